Imports System.Resources

''' <summary>
''' Reads the program's strings from the resource named Strings in the given root namespace.
''' </summary>
Public Class ResourceAccess

    Private m_Manager As ResourceManager

    Public Sub New(ByVal name As String)
        m_Manager = New ResourceManager(name & ".Strings", GetType(ResourceAccess).Assembly)
    End Sub

    Public Function GetString(ByVal key As String) As String
        Return m_Manager.GetString(key)
    End Function

End Class

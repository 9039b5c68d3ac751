Imports System.IO

''' <summary>
''' Helpers the forms share.
''' </summary>
Public Module CommonLib

    ''' <summary>
    ''' Gives the form and, through it, every control the program's font.
    ''' </summary>
    Public Sub FormFontInit(ByVal frm As Form, ByVal objFont As Font)
        frm.Font = objFont
    End Sub

    ''' <summary>
    ''' Centres the form on the working area of the screen that holds the point.
    ''' </summary>
    Public Sub FormCenteringPoint(ByVal frm As Form, ByVal pt As Point)
        Dim area As Rectangle = Screen.FromPoint(pt).WorkingArea
        frm.Location = New Point(area.Left + (area.Width - frm.Width) \ 2, area.Top + (area.Height - frm.Height) \ 2)
    End Sub

    ''' <summary>
    ''' The path of a file of that name in the temp folder.
    ''' </summary>
    Public Function TempPathFname(ByVal fname As String) As String
        Return Path.Combine(Path.GetTempPath(), fname)
    End Function

    ''' <summary>
    ''' The message with the text on a line of its own below it.
    ''' </summary>
    Public Function AppendStringMsg(ByVal msg As String, ByVal text As String) As String
        Return msg & vbCrLf & text
    End Function

End Module

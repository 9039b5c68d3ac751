Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The application's options, kept between runs in AppOption.xml in the user's application data
''' folder.
''' </summary>
Public Class AppControlInfo

    Private m_AppOption As New AppOption

    Public Property AppOption() As AppOption
        Get
            Return m_AppOption
        End Get
        Set(ByVal Value As AppOption)
            m_AppOption = Value
        End Set
    End Property

    Public Shared ReadOnly Property OptionFile() As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
                                "VirtualRemoteTool", "AppOption.xml")
        End Get
    End Property

    ''' <summary>
    ''' Reads the options kept by the last run; with none, or none readable, the defaults stay.
    ''' </summary>
    Public Sub Load()
        If Not File.Exists(OptionFile) Then
            Exit Sub
        End If
        Try
            Using fs As New FileStream(OptionFile, FileMode.Open, FileAccess.Read)
                AppOption = CType(New XmlSerializer(GetType(AppOption)).Deserialize(fs), AppOption)
            End Using
        Catch ex As InvalidOperationException
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Public Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(OptionFile))
        Using fs As New FileStream(OptionFile, FileMode.Create, FileAccess.Write)
            Dim serializer As New XmlSerializer(GetType(AppOption))
            serializer.Serialize(fs, AppOption)
        End Using
    End Sub

End Class

Public Class AppOption

    Private m_Hist As New AppHistory

    Public Property Hist() As AppHistory
        Get
            Return m_Hist
        End Get
        Set(ByVal Value As AppHistory)
            m_Hist = Value
        End Set
    End Property

End Class

''' <summary>
''' The logo dialog's history: the image files last used, newest first, and the folder last opened.
''' </summary>
Public Class AppHistory

    Private m_LogoSelCnt As Integer
    Private m_LogoImgFile As String() = New String() {}
    Private m_LogoFileOpenPath As String

    Public Property LogoSelCnt() As Integer
        Get
            Return m_LogoSelCnt
        End Get
        Set(ByVal Value As Integer)
            m_LogoSelCnt = Value
        End Set
    End Property

    Public Property LogoImgFile() As String()
        Get
            Return m_LogoImgFile
        End Get
        Set(ByVal Value As String())
            m_LogoImgFile = Value
        End Set
    End Property

    Public Property LogoFileOpenPath() As String
        Get
            Return m_LogoFileOpenPath
        End Get
        Set(ByVal Value As String)
            m_LogoFileOpenPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Entry indx, counted from 1; Nothing past the end.
    ''' </summary>
    Public Function GetLogoImgFile(ByVal indx As Integer) As String
        If indx > m_LogoImgFile.Length Then
            Return Nothing
        End If
        Return m_LogoImgFile(indx - 1)
    End Function

    Public Sub SetLogoImgFile(ByVal indx As Integer, ByVal fname As String)
        If indx > m_LogoImgFile.Length Then
            ReDim Preserve m_LogoImgFile(indx - 1)
        End If
        m_LogoImgFile(indx - 1) = fname
    End Sub

End Class

''' <summary>
''' The logo to transfer: its file, the loaded image's size and whether the file holds run-length
''' encoded data.
''' </summary>
Public Class LogoActionEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Read whole with File.ReadAllBytes when the transfer starts, and sent to the projector as it
    ''' stands.
    ''' </summary>
    Private m_ImageFile As String
    ''' <summary>
    ''' Passed to Projector.SendLogo with the file's bytes; per the class summary it is the loaded
    ''' image's width, not one read from the file's data.
    ''' </summary>
    Private m_BitmapWidth As Long
    Private m_BitmapHeight As Long
    ''' <summary>
    ''' Becomes the last argument of SendLogo, beside the image bytes and size.
    ''' </summary>
    Private m_RunLengthEncoding As Boolean

    Public Property ImageFile() As String
        Get
            Return m_ImageFile
        End Get
        Set(ByVal Value As String)
            m_ImageFile = Value
        End Set
    End Property

    Public Property BitmapWidth() As Long
        Get
            Return m_BitmapWidth
        End Get
        Set(ByVal Value As Long)
            m_BitmapWidth = Value
        End Set
    End Property

    Public Property BitmapHeight() As Long
        Get
            Return m_BitmapHeight
        End Get
        Set(ByVal Value As Long)
            m_BitmapHeight = Value
        End Set
    End Property

    Public Property RunLengthEncoding() As Boolean
        Get
            Return m_RunLengthEncoding
        End Get
        Set(ByVal Value As Boolean)
            m_RunLengthEncoding = Value
        End Set
    End Property

End Class

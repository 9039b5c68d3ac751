' Holds a logo image-size mode and several remote timing values, each backed by a named default
' constant. Initialize writes every default into the properties, and the constructor calls it, so
' a new instance and a re-initialized one hold the same values. The setters apply no range checks,
' so any Integer can replace a default.
Option Explicit On
Public Class ProfileSubFunctions

    ''' <summary>
    ''' LogoSupportImageSize is a plain Integer, so it stores these numeric values: OneSector is 0
    ''' and FourSector is 1.
    ''' </summary>
    Public Enum LogoSupportImageSizeVal
        OneSector = 0
        FourSector = 1
    End Enum

    ''' <summary>
    ''' &amp;HFFFC is 65532, four below 65536, and &amp;H3FFFC is 262140, four below 262144; no code
    ''' in this class reads either constant.
    ''' </summary>
    Public Const MAX_LOGO_DATA_SIZE_0 As Int32 = &HFFFC
    Public Const MAX_LOGO_DATA_SIZE_1 As Int32 = &H3FFFC
    ''' <summary>
    ''' These Int16 defaults widen to Integer when Initialize assigns them to the Integer
    ''' properties.
    ''' </summary>
    Public Const DEF_REMOTE_PROHIBITION_TIME As Int16 = 100
    Public Const DEF_REMOTE_REPEAT_TIME_FST As Int16 = 2000
    Public Const DEF_REMOTE_REPEAT_TIME_SND As Int16 = 1000
    Public Const DEF_REMOTE_TOOLTIP_DELAY As Int32 = 1500
    Public Const DEF_REMOTE_KEYBOARD_PROHIBITION_TIME As Int32 = 500

    Private m_LogoSupportImageSize As Integer
    Private m_RemoteProhibitionTime As Integer
    Private m_RemoteRepeatTimeFst As Integer
    Private m_RemoteRepeatTimeSnd As Integer
    Private m_RemoteTooltipDelay As Integer
    Private m_RemoteKeyboardProhibitionTime As Integer

    Property LogoSupportImageSize() As Integer
        Get
            Return m_LogoSupportImageSize
        End Get
        Set(ByVal Value As Integer)
            m_LogoSupportImageSize = Value
        End Set
    End Property

    Property RemoteProhibitionTime() As Integer
        Get
            Return m_RemoteProhibitionTime
        End Get
        Set(ByVal Value As Integer)
            m_RemoteProhibitionTime = Value
        End Set
    End Property

    Property RemoteRepeatTimeFst() As Integer
        Get
            Return m_RemoteRepeatTimeFst
        End Get
        Set(ByVal Value As Integer)
            m_RemoteRepeatTimeFst = Value
        End Set
    End Property

    Property RemoteRepeatTimeSnd() As Integer
        Get
            Return m_RemoteRepeatTimeSnd
        End Get
        Set(ByVal Value As Integer)
            m_RemoteRepeatTimeSnd = Value
        End Set
    End Property

    Property RemoteTooltipDelay() As Integer
        Get
            Return m_RemoteTooltipDelay
        End Get
        Set(ByVal Value As Integer)
            m_RemoteTooltipDelay = Value
        End Set
    End Property

    Property RemoteKeyboardProhibitionTime() As Integer
        Get
            Return m_RemoteKeyboardProhibitionTime
        End Get
        Set(ByVal Value As Integer)
            m_RemoteKeyboardProhibitionTime = Value
        End Set
    End Property

    Public Sub New()

        Call Initialize()

    End Sub

    ''' <summary>
    ''' Can be called again after construction to restore every property to its default, overwriting
    ''' any values set since.
    ''' </summary>
    Public Sub Initialize()

        LogoSupportImageSize = LogoSupportImageSizeVal.FourSector
        RemoteProhibitionTime = DEF_REMOTE_PROHIBITION_TIME
        RemoteRepeatTimeFst = DEF_REMOTE_REPEAT_TIME_FST
        RemoteRepeatTimeSnd = DEF_REMOTE_REPEAT_TIME_SND
        RemoteTooltipDelay = DEF_REMOTE_TOOLTIP_DELAY
        RemoteKeyboardProhibitionTime = DEF_REMOTE_KEYBOARD_PROHIBITION_TIME

    End Sub

End Class

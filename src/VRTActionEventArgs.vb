''' <summary>
''' A request from a dialog to the main window: what to do, and what it needs for that.
''' </summary>
Public Class VRTActionEventArgs
    Inherits EventArgs

    Public Enum Action
        LogoTransExecute
        ViewHelp
        ViewLogoPasswordSettings
    End Enum

    Private m_UserAction As Action
    Private m_Param As Object

    Public Property UserAction() As Action
        Get
            Return m_UserAction
        End Get
        Set(ByVal Value As Action)
            m_UserAction = Value
        End Set
    End Property

    Public Property Param() As Object
        Get
            Return m_Param
        End Get
        Set(ByVal Value As Object)
            m_Param = Value
        End Set
    End Property

End Class

' Bundles header information with an array of model settings and a separate count of them. The
' constructor leaves the count at zero while allocating one default model.
Option Explicit On
Public Class ProfileSetting

    Private m_HeaderInfo As ProfileHeaderInfo
    Private m_SettingCount As Int32
    Private m_Setting As ProfileModel()

    Property HeaderInfo() As ProfileHeaderInfo
        Get
            Return m_HeaderInfo
        End Get
        Set(ByVal Value As ProfileHeaderInfo)
            m_HeaderInfo = Value
        End Set
    End Property

    Property SettingCount() As Int32
        Get
            Return m_SettingCount
        End Get
        Set(ByVal Value As Int32)
            m_SettingCount = Value
        End Set
    End Property

    Property Setting() As ProfileModel()
        Get
            Return m_Setting
        End Get
        Set(ByVal Value As ProfileModel())
            m_Setting = Value
        End Set
    End Property

    Public Sub New()

        HeaderInfo = New ProfileHeaderInfo

        SettingCount = 0

        ' ReDim with upper bound 0 gives a one-element array, so Setting(0) exists even while
        ' SettingCount is 0; no code here ties the count to the array length.
        ReDim Setting(0)

        Setting(0) = New ProfileModel

    End Sub

End Class

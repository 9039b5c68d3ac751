''' <summary>
''' Holds a profile's settings as 31 Boolean flags named after projector requests, commands and
''' checks, plus two free strings and two Integer logo settings whose expected values the nested
''' enums list. Each property is a plain wrapper over its own private field, with no validation,
''' events or links between members, so changing one never alters another. The constructor runs
''' Initialize, which writes a fixed default into every member: 20 flags start True, 11 start False,
''' both strings start as Nothing, and the logo settings start at ALL and None. Callers then
''' overwrite single members, and can call Initialize again to return the whole object to those
''' defaults.
''' </summary>
Public Class ProfileFunctions

    '/// <summary>Request Projector Name.</summary>
    Private m_ReqProjectorName As Boolean
    ''' <summary>
    ''' Both projector-name flags default to False, unlike most request flags, so a caller that
    ''' needs them must turn them on after construction or after any later Initialize call.
    ''' </summary>
    Public Property ReqProjectorName() As Boolean
        Get
            Return Me.m_ReqProjectorName
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqProjectorName = Value
        End Set
    End Property

    '/// <summary>Set Projector Name.</summary>
    Private m_SetProjectorName As Boolean
    Public Property SetProjectorName() As Boolean
        Get
            Return Me.m_SetProjectorName
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetProjectorName = Value
        End Set
    End Property

    '/// <summary>Request the current Input Terminal.</summary>
    Private m_ReqInputTerminal As Boolean
    ''' <summary>
    ''' Input terminal request and change both default to True; they are separate fields, so turning
    ''' one off leaves the other on.
    ''' </summary>
    Public Property ReqInputTerminal() As Boolean
        Get
            Return Me.m_ReqInputTerminal
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqInputTerminal = Value
        End Set
    End Property

    '/// <summary>Change Input Terminal by pushing a key.</summary>
    Private m_SetInputTerminal As Boolean
    Public Property SetInputTerminal() As Boolean
        Get
            Return Me.m_SetInputTerminal
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetInputTerminal = Value
        End Set
    End Property

    '/// <summary>Request Input Terminal's Remark.</summary>
    Private m_ReqRemark As Boolean
    Public Property ReqRemark() As Boolean
        Get
            Return Me.m_ReqRemark
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqRemark = Value
        End Set
    End Property

    '/// <summary>Request Power Status.</summary>
    Private m_ReqPowerSts As Boolean
    Public Property ReqPowerSts() As Boolean
        Get
            Return Me.m_ReqPowerSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqPowerSts = Value
        End Set
    End Property

    '/// <summary>To set the projector power on.</summary>
    Private m_SetPowerOn As Boolean
    ''' <summary>
    ''' Power on and power off are independent flags rather than one state, so both can be True or
    ''' both False at once; nothing here keeps them consistent.
    ''' </summary>
    Public Property SetPowerOn() As Boolean
        Get
            Return Me.m_SetPowerOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetPowerOn = Value
        End Set
    End Property

    '/// <summary>To set the projector power off.</summary>
    Private m_SetPowerOff As Boolean
    Public Property SetPowerOff() As Boolean
        Get
            Return Me.m_SetPowerOff
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetPowerOff = Value
        End Set
    End Property

    '/// <summary>Request the Picture Mute status.</summary>
    Private m_ReqPicMuteSts As Boolean
    ''' <summary>
    ''' Picture, sound and OSD mute each get three separate flags (request status, turn on, turn
    ''' off), and all nine default to True in Initialize.
    ''' </summary>
    Public Property ReqPicMuteSts() As Boolean
        Get
            Return Me.m_ReqPicMuteSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqPicMuteSts = Value
        End Set
    End Property

    '/// <summary>Turn on the Picture Mute status.</summary>
    Private m_SetPicMuteOn As Boolean
    Public Property SetPicMuteOn() As Boolean
        Get
            Return Me.m_SetPicMuteOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetPicMuteOn = Value
        End Set
    End Property

    '/// <summary>Turn off the Picture Mute status.</summary>
    Private m_SetPicMuteOff As Boolean
    Public Property SetPicMuteOff() As Boolean
        Get
            Return Me.m_SetPicMuteOff
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetPicMuteOff = Value
        End Set
    End Property

    '/// <summary>Request the Sound Mute status.</summary>
    Private m_ReqSndMuteSts As Boolean
    Public Property ReqSndMuteSts() As Boolean
        Get
            Return Me.m_ReqSndMuteSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqSndMuteSts = Value
        End Set
    End Property

    '/// <summary>Turn on the Sound Mute status.</summary>
    Private m_SetSndMuteOn As Boolean
    Public Property SetSndMuteOn() As Boolean
        Get
            Return Me.m_SetSndMuteOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetSndMuteOn = Value
        End Set
    End Property

    '/// <summary>Turn off the Sound Mute status.</summary>
    Private m_SetSndMuteOff As Boolean
    Public Property SetSndMuteOff() As Boolean
        Get
            Return Me.m_SetSndMuteOff
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetSndMuteOff = Value
        End Set
    End Property

    '/// <summary>Request the OSD Mute status.</summary>
    Private m_ReqOsdMuteSts As Boolean
    Public Property ReqOsdMuteSts() As Boolean
        Get
            Return Me.m_ReqOsdMuteSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqOsdMuteSts = Value
        End Set
    End Property

    '/// <summary>Turn on the OSD Mute status.</summary>
    Private m_SetOsdMuteOn As Boolean
    Public Property SetOsdMuteOn() As Boolean
        Get
            Return Me.m_SetOsdMuteOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetOsdMuteOn = Value
        End Set
    End Property

    '/// <summary>Turn off the OSD Mute status.</summary>
    Private m_SetOsdMuteOff As Boolean
    Public Property SetOsdMuteOff() As Boolean
        Get
            Return Me.m_SetOsdMuteOff
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetOsdMuteOff = Value
        End Set
    End Property

    '/// <summary>Set the logo by uploading file.</summary>
    Private m_SetLogo As Boolean
    ''' <summary>
    ''' SetLogo defaults to False while other logo members keep non-off defaults (ChkLogoPasscodeSts
    ''' True, LogoSupportImageType ALL); nothing in this class makes those depend on SetLogo.
    ''' </summary>
    Public Property SetLogo() As Boolean
        Get
            Return Me.m_SetLogo
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetLogo = Value
        End Set
    End Property

    '/// <summary>Request Freeze Status.</summary>
    Private m_ReqFreezeSts As Boolean
    Public Property ReqFreezeSts() As Boolean
        Get
            Return Me.m_ReqFreezeSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqFreezeSts = Value
        End Set
    End Property

    '/// <summary>Request Long Model name.</summary>
    Private m_ReqLongModelName As Boolean
    Public Property ReqLongModelName() As Boolean
        Get
            Return Me.m_ReqLongModelName
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReqLongModelName = Value
        End Set
    End Property

    '/// <summary>To press keys repeatedly.</summary>
    Private m_KeyRepeat As Boolean
    Public Property KeyRepeat() As Boolean
        Get
            Return Me.m_KeyRepeat
        End Get
        Set(ByVal Value As Boolean)
            Me.m_KeyRepeat = Value
        End Set
    End Property

    '/// <summary>Set Freeze.</summary>
    Private m_SetFreezeSupported As Boolean
    ''' <summary>
    ''' Defaults to True together with ReqFreezeSts, though the two fields are set independently.
    ''' </summary>
    Public Property SetFreezeSupported() As Boolean
        Get
            Return Me.m_SetFreezeSupported
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetFreezeSupported = Value
        End Set
    End Property

    '/// <summary>Gets/Sets the bitmap string of Picture.</summary>
    Private m_PictureImage As String
    ''' <summary>
    ''' Starts as Nothing after Initialize, so readers must handle Nothing before using the string.
    ''' </summary>
    Public Property PictureImage() As String
        Get
            Return Me.m_PictureImage
        End Get
        Set(ByVal Value As String)
            Me.m_PictureImage = Value
        End Set
    End Property

    '/// <summary>Raw string of SubFunction.</summary>
    Private m_SubFunctions As String
    ''' <summary>
    ''' Stored exactly as given; this class never parses it into the Boolean flags, so setting it
    ''' changes no flag and setting a flag does not update it.
    ''' </summary>
    Public Property SubFunctions() As String
        Get
            Return Me.m_SubFunctions
        End Get
        Set(ByVal Value As String)
            Me.m_SubFunctions = Value
        End Set
    End Property

    '/// <summary>Check Logo Resolution.</summary>
    Private m_ChkLogoResolution As Boolean
    Public Property ChkLogoResolution() As Boolean
        Get
            Return Me.m_ChkLogoResolution
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ChkLogoResolution = Value
        End Set
    End Property

    '/// <summary>Check Logo Passcode status Subfunction </summary>
    Private m_ChkLogoPasscodeSts As Boolean
    Public Property ChkLogoPasscodeSts() As Boolean
        Get
            Return Me.m_ChkLogoPasscodeSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ChkLogoPasscodeSts = Value
        End Set
    End Property

    '/// <summary>Check Remote PowerOff Second Code Subfunction </summary>
    Private m_RemotePowerOff2ndCode As Boolean
    Public Property RemotePowerOff2ndCode() As Boolean
        Get
            Return Me.m_RemotePowerOff2ndCode
        End Get
        Set(ByVal Value As Boolean)
            Me.m_RemotePowerOff2ndCode = Value
        End Set
    End Property

    '/// <summary>This is for setting Network device Name for computer 1 in a new file or existing file.</summary>
    Private m_SetRemoteComputer1 As Boolean
    Public Property SetRemoteComputer1() As Boolean
        Get
            Return Me.m_SetRemoteComputer1
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetRemoteComputer1 = Value
        End Set
    End Property

    '/// <summary>Logo using run length encoding Subfunction </summary>
    Private m_UseLogoRunLengthEncoding As Boolean
    Public Property UseLogoRunLengthEncoding() As Boolean
        Get
            Return Me.m_UseLogoRunLengthEncoding
        End Get
        Set(ByVal Value As Boolean)
            Me.m_UseLogoRunLengthEncoding = Value
        End Set
    End Property

    '/// <summary>Check Lens Cover Status</summary>
    Private m_ChkLensCoverSts As Boolean
    Public Property ChkLensCoverSts() As Boolean
        Get
            Return Me.m_ChkLensCoverSts
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ChkLensCoverSts = Value
        End Set
    End Property

    '/// <summary>Check for Timers for Recovery step4</summary>
    Private m_Step4Recovery As Boolean
    Public Property Step4Recovery() As Boolean
        Get
            Return Me.m_Step4Recovery
        End Get
        Set(ByVal Value As Boolean)
            Me.m_Step4Recovery = Value
        End Set
    End Property

    '/// <summary>Logo Password Check Subfunction </summary>
    Private m_LogoPasswordSettings As Boolean
    Public Property LogoPasswordSettings() As Boolean
        Get
            Return Me.m_LogoPasswordSettings
        End Get
        Set(ByVal Value As Boolean)
            Me.m_LogoPasswordSettings = Value
        End Set
    End Property

    '/// <summary>Supported Logo image type</summary>
    Private m_LogoSupportImageType As Integer
    ''' <summary>
    ''' Typed as Integer rather than LogoSupportImageTypeVal, so any Integer is accepted, including
    ''' values outside 0 to 3; compare it with the enum members to interpret it.
    ''' </summary>
    Public Property LogoSupportImageType() As Integer
        Get
            Return Me.m_LogoSupportImageType
        End Get
        Set(ByVal Value As Integer)
            Me.m_LogoSupportImageType = Value
        End Set
    End Property
    ''' <summary>
    ''' Test these by equality, not by range: ALL is 2 and OnlyJpeg is 3, so a check such as value
    ''' &gt;= BitmapAndJpeg would also be true for OnlyJpeg, which excludes bitmaps.
    ''' </summary>
    Public Enum LogoSupportImageTypeVal As Integer
        OnlyBitmap = &H0
        BitmapAndJpeg = &H1
        ALL = &H2
        OnlyJpeg = &H3
    End Enum

    '/// <summary>Set Logo Only Power On</summary>
    Private m_SetLogoOnlyPowerOn As Boolean
    Public Property SetLogoOnlyPowerOn() As Boolean
        Get
            Return Me.m_SetLogoOnlyPowerOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SetLogoOnlyPowerOn = Value
        End Set
    End Property

    '/// <summary>Logo resolution restriction</summary>
    Private m_LogoRestrict As Integer
    ''' <summary>
    ''' Also an Integer with no range check; LogoRestrictVal gives 0 to 2 as the named values.
    ''' </summary>
    Public Property LogoRestrict() As Integer
        Get
            Return Me.m_LogoRestrict
        End Get
        Set(ByVal Value As Integer)
            Me.m_LogoRestrict = Value
        End Set
    End Property
    ''' <summary>
    ''' None is 0, the same value a fresh Integer field already holds, so an unset field and an
    ''' explicit None cannot be told apart.
    ''' </summary>
    Public Enum LogoRestrictVal As Integer
        None = &H0
        OnlyPanelSize = &H1
        MultipleLimit = &H2
    End Enum

    ''' <summary>
    ''' Routing construction through Initialize keeps the defaults in one place, so a new object and
    ''' one reset later by Initialize end up in the same state.
    ''' </summary>
    Public Sub New()
        ' Before this call every Boolean field is False, both strings Nothing and both Integers 0;
        ' Initialize overwrites all of them.
        Initialize()
    End Sub

    '/// <summary>Initialize subfunctions.</summary>
    Public Sub Initialize()
        ' Each assignment goes through the public property setter and none depends on another, so
        ' their order does not matter; calling this on a used instance discards every earlier
        ' setting, including both strings.
        ReqProjectorName = False
        SetProjectorName = False
        ReqInputTerminal = True
        SetInputTerminal = True
        ReqRemark = True
        ReqPowerSts = True
        SetPowerOn = True
        SetPowerOff = True
        ReqPicMuteSts = True
        SetPicMuteOn = True
        SetPicMuteOff = True
        ReqSndMuteSts = True
        SetSndMuteOn = True
        SetSndMuteOff = True
        ReqOsdMuteSts = True
        SetOsdMuteOn = True
        SetOsdMuteOff = True
        SetLogo = False
        ReqFreezeSts = True
        ReqLongModelName = False
        KeyRepeat = False
        SetFreezeSupported = True
        ' Resetting to Nothing here clears any earlier picture or raw sub-function text when
        ' Initialize is called again.
        PictureImage = Nothing
        SubFunctions = Nothing
        ChkLogoResolution = False
        ChkLogoPasscodeSts = True
        RemotePowerOff2ndCode = False
        SetRemoteComputer1 = True
        UseLogoRunLengthEncoding = False
        ChkLensCoverSts = False
        Step4Recovery = True
        LogoPasswordSettings = False
        ' Stores 2 in the Integer field; the enum value converts to Integer without a cast.
        LogoSupportImageType = LogoSupportImageTypeVal.ALL
        SetLogoOnlyPowerOn = False
        ' Stores 0, the value the field already held at construction, but this matters when
        ' Initialize resets an object already in use.
        LogoRestrict = LogoRestrictVal.None
    End Sub

End Class

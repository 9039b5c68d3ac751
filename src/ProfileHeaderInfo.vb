''' <summary>
''' Holds four header strings for a profile (magic code, rev code, profile version and extra
''' version) as plain field-backed properties with no parsing or validation. The constructor sets
''' all four to Nothing, so any field a caller has not filled in reads back as Nothing.
''' </summary>
Public Class ProfileHeaderInfo

    '/// <summary>Magic Code string of header info.</summary>
    Public Property MagicCode() As String
        Get
            Return Me.m_MagicCode
        End Get
        Set(ByVal Value As String)
            Me.m_MagicCode = Value
        End Set
    End Property
    Private m_MagicCode As String

    '/// <summary>Rev Code string of header info.</summary>
    Public Property RevCode() As String
        Get
            Return Me.m_RevCode
        End Get
        Set(ByVal Value As String)
            Me.m_RevCode = Value
        End Set
    End Property
    Private m_RevCode As String

    '/// <summary>Profile Version of header info.</summary>
    Public Property ProfileVersion() As String
        Get
            Return Me.m_ProfileVersion
        End Get
        Set(ByVal Value As String)
            Me.m_ProfileVersion = Value
        End Set
    End Property
    Private m_ProfileVersion As String

    '/// <summary>Extra Version string of header info.</summary>
    Public Property ExtraVersion() As String
        Get
            Return Me.m_ExtraVersion
        End Get
        Set(ByVal Value As String)
            Me.m_ExtraVersion = Value
        End Set
    End Property
    Private m_ExtraVersion As String
    ''' <summary>
    ''' Assigning Nothing matches the default of a String field, so an unfilled header value is
    ''' Nothing rather than an empty string.
    ''' </summary>
    Public Sub New()
        MagicCode = Nothing
        RevCode = Nothing
        ProfileVersion = Nothing
        ExtraVersion = Nothing
    End Sub
End Class

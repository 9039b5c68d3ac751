''' <summary>
''' Holds up to TERM_MAX (35) input terminals as two parallel arrays, Term for a byte code and Name
''' for a remark, sharing the same slot index, with Count giving the number of slots in use. The
''' constructor sizes both arrays before calling Initialize, which clears every slot and sets Count
''' to 0.
''' </summary>
Public Class ProfileInputTerm

    '/// <summary>The maximum input terminals.</summary>
    Public Const TERM_MAX As Integer = 35

    '/// <summary>The number of input terminals in the list.</summary>
    Public Property Count() As Integer
        Get
            Return Me.m_Count
        End Get
        Set(ByVal Value As Integer)
            Me.m_Count = Value
        End Set
    End Property
    Private m_Count As Integer

    '/// <summary>Array of each input terminal.</summary>
    Public Property Term() As Byte()
        Get
            Return Me.m_Term
        End Get
        Set(ByVal Value As Byte())
            Me.m_Term = Value
        End Set
    End Property
    Private m_Term() As Byte

    '/// <summary>Array of each remark.</summary>
    Public Property Name() As String()
        Get
            Return Me.m_Name
        End Get
        Set(ByVal Value As String())
            Me.m_Name = Value
        End Set
    End Property
    Private m_Name() As String

    Public Sub New()
        ' ReDim takes the upper bound, so TERM_MAX - 1 (34) gives indices 0 to 34, exactly 35
        ' elements.
        ReDim m_Term(TERM_MAX - 1)
        ReDim m_Name(TERM_MAX - 1)
        ' Must come after both ReDim lines, because Initialize writes every index from 0 to
        ' TERM_MAX - 1 through the Term and Name getters.
        Initialize()
    End Sub
    Public Sub Initialize()
        Count = 0
        Dim i As Integer = 0
        Do While (i < TERM_MAX)
            ' Assigning Nothing to a Byte element stores 0, so a cleared slot holds terminal code
            ' 0 and a Nothing name.
            Me.Term(i) = Nothing
            Me.Name(i) = Nothing
            i += 1
        Loop
    End Sub

End Class

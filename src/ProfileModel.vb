' Groups a model code with function, input-terminal and sub-function settings for one model. The
' constructor zeroes the code and assigns a new instance of each settings type through the
' properties. The properties store and return values without any checks.
Option Explicit On
Public Class ProfileModel

    Private m_ModelCode As UInt32
    Private m_Func As ProfileFunctions
    Private m_InputTerm As ProfileInputTerm
    Private m_SubFunc As ProfileSubFunctions

    Property ModelCode() As UInt32
        Get
            Return m_ModelCode
        End Get
        Set(ByVal Value As UInt32)
            m_ModelCode = Value
        End Set
    End Property

    Property Func() As ProfileFunctions
        Get
            Return m_Func
        End Get
        Set(ByVal Value As ProfileFunctions)
            m_Func = Value
        End Set
    End Property

    Property InputTerm() As ProfileInputTerm
        Get
            Return m_InputTerm
        End Get
        Set(ByVal Value As ProfileInputTerm)
            m_InputTerm = Value
        End Set
    End Property

    Property SubFunc() As ProfileSubFunctions
        Get
            Return m_SubFunc
        End Get
        Set(ByVal Value As ProfileSubFunctions)
            m_SubFunc = Value
        End Set
    End Property

    Public Sub New()

        ModelCode = 0

        Func = New ProfileFunctions

        InputTerm = New ProfileInputTerm

        ' Building ProfileSubFunctions runs its Initialize, so a new model starts with the default
        ' logo size mode and remote timing values.
        SubFunc = New ProfileSubFunctions

    End Sub
End Class

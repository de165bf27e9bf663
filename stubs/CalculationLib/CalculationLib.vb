' Stand-in for the host program's library CalculationLib, which cannot be had here. It holds only
' the members that the plug-ins use, so that they build and a host (the example) can run them.

Public Interface ICalculator
End Interface

Public Enum ThreasholdResultValue
    Unknown
    InThreshold
    OutOfThreshold
End Enum

Public Enum E_ResultCorrectnessType
    OK
    [Error]
End Enum

Public Class ResultValue
    Private ReadOnly _value As String
    Private ReadOnly _correctness As E_ResultCorrectnessType
    Private ReadOnly _text1 As String
    Private ReadOnly _text2 As String

    ''' <summary>
    ''' The second argument is passed as Nothing by its only caller and is not kept.
    ''' </summary>
    Public Sub New(value As String, tag As Object, correctness As E_ResultCorrectnessType, text1 As String, text2 As String)
        _value = value
        _correctness = correctness
        _text1 = text1
        _text2 = text2
    End Sub

    Public ReadOnly Property Value As String
        Get
            Return _value
        End Get
    End Property
    Public ReadOnly Property Correctness As E_ResultCorrectnessType
        Get
            Return _correctness
        End Get
    End Property
    Public ReadOnly Property Text1 As String
        Get
            Return _text1
        End Get
    End Property
    Public ReadOnly Property Text2 As String
        Get
            Return _text2
        End Get
    End Property
End Class

Namespace MatrixAutoFill
    Public Interface IMatrixAutoFill
        ReadOnly Property IsForEnumTest As Boolean
        ReadOnly Property NeedValues As List(Of String)
        Function MakeValue(sourceValues As List(Of SourceValue)) As ResultValue
    End Interface

    ''' <summary>
    ''' One reading that the host hands to an auto-fill: its mix, channel and threshold result.
    ''' </summary>
    Public Class SourceValue
        Public Property MixName As String
        Public Property ChannelName As String
        Public Property Value As ThreasholdResultValue?
    End Class
End Namespace

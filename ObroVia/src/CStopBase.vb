Option Strict Off
Option Explicit On

''' <summary>
''' Base of the stops: its name, whether it is a stop loss, how its levels are worked out
''' (close or high/low, price unit, entry calculation) and its named parameters.
''' </summary>
<Serializable()> _
Public MustInherit Class CStopBase

    Protected masParameterNames() As String = New String() {}
    Protected mafParameterValues() As Single = New Single() {}

    Public Overridable Property ShortName() As String = ""
    Public Overridable Property StopLossType() As Boolean
    Public Overridable Property UseClosePrice() As Boolean
    Public Overridable Property Unit() As enuPriceUnit
    Public Overridable Property EntryCalcOption() As INSStops.enuEntryCalcOptions

    ''' <summary>
    ''' True when the stop can be computed (a script stop: once its script is compiled).
    ''' </summary>
    Public Overridable ReadOnly Property Compiled() As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property NumParameters() As Integer
        Get
            Return masParameterNames.Length
        End Get
    End Property

    Public ReadOnly Property ParameterName(ByVal nIndex As Integer) As String
        Get
            Return masParameterNames(nIndex)
        End Get
    End Property

    Public Property ParameterValue(ByVal nIndex As Integer) As Single
        Get
            Return mafParameterValues(nIndex)
        End Get
        Set(ByVal Value As Single)
            mafParameterValues(nIndex) = Value
        End Set
    End Property

End Class

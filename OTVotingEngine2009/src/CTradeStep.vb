Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia

''' <summary>
''' A step of a trade plan: its conditions, which run together until one is satisfied.
''' </summary>
<Serializable()> _
Public Class CTradeStep
    Implements ITradeStep

    ''' <summary>
    ''' Condition order matters: CompareTo matches conditions by index, and Description joins them
    ''' in this order.
    ''' </summary>
    Private maoConditions As New List(Of ITradeCondition)

    ''' <summary>
    ''' New steps start long and at 100 percent; CopyLongPlan sets IsLong to False on the mirrored
    ''' steps.
    ''' </summary>
    Public Property QuantityPercent() As Single = 100 Implements ITradeStep.QuantityPercent
    Public Property IsLong() As Boolean = True Implements ITradeStep.IsLong
    Public Property Started() As Boolean Implements ITradeStep.Started
    Public Property Completed() As Boolean Implements ITradeStep.Completed
    Public Property StartDate() As Date Implements ITradeStep.StartDate
    Public Property CompletedDate() As Date Implements ITradeStep.CompletedDate

    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements ITradeStep.ToBinary
        CTradePlanTemplate.WriteObject(oWriter, Me)
    End Sub

    ''' <summary>
    ''' This works like CTradeCondition.FromBinary: stored fields are copied onto this instance.
    ''' </summary>
    Public Sub FromBinary(ByVal oReader As BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) Implements ITradeStep.FromBinary
        CTradePlanTemplate.CopyFields(CTradePlanTemplate.ReadObject(oReader), Me)
    End Sub

    Public Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeStep Implements ITradeStep.Clone
        Return CTradePlanTemplate.Copy(Me)
    End Function

    Public Function CompareTo(ByVal oTradeStep As ITradeStep, ByVal bInvertVBAFormulae As Boolean) As Integer Implements ITradeStep.CompareTo
        ' Steps with fewer conditions sort first, before any condition contents are compared.
        If NumConditions <> oTradeStep.NumConditions Then Return NumConditions.CompareTo(oTradeStep.NumConditions)
        For nCondition As Integer = 0 To NumConditions - 1
            Dim nCompare As Integer = maoConditions(nCondition).CompareTo(oTradeStep(nCondition), bInvertVBAFormulae)
            If nCompare <> 0 Then Return nCompare
        Next
        Return 0
    End Function

    Public Sub AddCondition(ByVal oCondition As ITradeCondition) Implements ITradeStep.AddCondition
        maoConditions.Add(oCondition)
    End Sub

    Public Sub RemoveCondition(ByVal oCondition As ITradeCondition) Implements ITradeStep.RemoveCondition
        ' List.Remove uses Equals, which CTradeCondition does not override, so it removes the
        ' first entry that is this same object. It does nothing if the object is absent.
        maoConditions.Remove(oCondition)
    End Sub

    Public Sub RemoveConditionByIndex(ByVal nIndex As Integer) Implements ITradeStep.RemoveConditionByIndex
        ' An index out of range throws ArgumentOutOfRangeException.
        maoConditions.RemoveAt(nIndex)
    End Sub

    Public Sub RemoveAllConditions() Implements ITradeStep.RemoveAllConditions
        maoConditions.Clear()
    End Sub

    Public Function HasFilledOrder() As Boolean Implements ITradeStep.HasFilledOrder
        ' An empty step has neither a filled nor a submitted order.
        Return maoConditions.Any(Function(c) c.OrderFilled)
    End Function

    Public Function HasSubmittedOrder() As Boolean Implements ITradeStep.HasSubmittedOrder
        Return maoConditions.Any(Function(c) c.OrderSubmitted)
    End Function

    ''' <summary>
    ''' A step needs a condition, and each of its conditions must be valid.
    ''' </summary>
    Public Function Validate(ByVal nCurrentStep As Integer, ByVal nTotalSteps As Integer, ByVal bPaperBased As Boolean, ByVal bOmniPilot As Boolean, ByVal bRequireBrokerStop As Boolean, ByVal sSymbol As String, ByVal sExchange As String, ByRef sError As String) As Boolean Implements ITradeStep.Validate
        ' A step with no conditions is invalid, as there is nothing to run or to lead on.
        If maoConditions.Count = 0 Then
            sError = TL("Step %1 has no condition.", nCurrentStep + 1)
            Return False
        End If
        For nCondition As Integer = 0 To maoConditions.Count - 1
            ' nCondition is zero-based, and checking stops at the first invalid condition.
            If Not maoConditions(nCondition).ValidateCondition(nCurrentStep, nCondition, nTotalSteps, sError) Then Return False
        Next
        Return True
    End Function

    Public Function Description() As String Implements ITradeStep.Description
        ' Descriptions are joined in list order with the translated " or ".
        Return String.Join(TL(" or "), maoConditions.Select(Function(c) c.ConditionDescription()).ToArray())
    End Function

    Public ReadOnly Property NumConditions() As Integer Implements ITradeStep.NumConditions
        Get
            Return maoConditions.Count
        End Get
    End Property

    Public ReadOnly Property Conditions() As ITradeCondition() Implements ITradeStep.Conditions
        Get
            ' A new array each call; its elements are the step's own conditions.
            Return maoConditions.ToArray()
        End Get
    End Property

    Default Public ReadOnly Property ConditionByIndex(ByVal nIndex As Integer) As ITradeCondition Implements ITradeStep.ConditionByIndex
        Get
            Return maoConditions(nIndex)
        End Get
    End Property

End Class

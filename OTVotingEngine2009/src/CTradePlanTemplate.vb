Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports ObroVia

''' <summary>
''' A trade plan template: a named pair of plans, one for long entries and one for short ones,
''' set for an account, a symbol and a time frame. Templates, plans, steps and conditions are
''' kept as binary (the strategy file's trade plan table holds a template's bytes).
''' </summary>
<Serializable()> _
Public Class CTradePlanTemplate
    Implements ITradePlanTemplate

    ''' <summary>
    ''' TemplateName is the first key in CompareTo, before either plan.
    ''' </summary>
    Public Property TemplateName() As String = "" Implements ITradePlanTemplate.TemplateName
    ''' <summary>
    ''' Either plan may be Nothing. SetTradeInfo and Validate skip a missing plan, and ComparePlans
    ''' sorts it first.
    ''' </summary>
    Public Property LongPlan() As ITradePlan Implements ITradePlanTemplate.LongPlan
    Public Property ShortPlan() As ITradePlan Implements ITradePlanTemplate.ShortPlan

    ''' <summary>
    ''' These fields change only through SetTradeInfo, or when FromBinary overwrites them.
    ''' FromBinary keeps the stored initial quantity but replaces the other fields with the caller's
    ''' values.
    ''' </summary>
    Private msAccountName As String
    Private mfInitialQuantity As Single
    ''' <summary>
    ''' Validate passes msSymbol and msExchange on to every step's Validate.
    ''' </summary>
    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymbolType As enuSymbolType
    Private mnPeriodicity As enuPeriodicity
    Private mnCompression As Short

    ''' <summary>
    ''' The format is an Int32 byte count followed by the serialized bytes; ReadObject depends on
    ''' that prefix. Every ToBinary in these classes writes this form.
    ''' </summary>
    Friend Shared Sub WriteObject(ByVal oWriter As BinaryWriter, ByVal oObject As Object)
        Using oStream As New MemoryStream
            ' "Call New ..." calls Serialize on a new formatter without keeping it in a variable.
            Call New BinaryFormatter().Serialize(oStream, oObject)
            oWriter.Write(CInt(oStream.Length))
            oWriter.Write(oStream.ToArray())
        End Using
    End Sub

    Friend Shared Function ReadObject(ByVal oReader As BinaryReader) As Object
        ' The count is read first, then that many bytes. At the end of the stream ReadBytes
        ' returns fewer bytes, and Deserialize then fails.
        Dim abData() As Byte = oReader.ReadBytes(oReader.ReadInt32())
        Using oStream As New MemoryStream(abData)
            Return New BinaryFormatter().Deserialize(oStream)
        End Using
    End Function

    ''' <summary>
    ''' A deep copy of oObject.
    ''' </summary>
    Friend Shared Function Copy(ByVal oObject As Object) As Object
        ' Copy writes into memory, rewinds and reads back, which yields a new object graph.
        Using oStream As New MemoryStream
            Dim oWriter As New BinaryWriter(oStream)
            WriteObject(oWriter, oObject)
            ' Without rewinding, the read would start at the stream's end, and ReadInt32 would
            ' throw EndOfStreamException.
            oStream.Position = 0
            Return ReadObject(New BinaryReader(oStream))
        End Using
    End Function

    ''' <summary>
    ''' Gives oTarget every field of oSource (both of one class).
    ''' </summary>
    Friend Shared Sub CopyFields(ByVal oSource As Object, ByVal oTarget As Object)
        ' The fields come from the target's type and include non-public ones such as auto-property
        ' backing fields. Values are assigned as they stand, so the target takes over the objects
        ' the freshly read source holds.
        For Each oField As FieldInfo In oTarget.GetType().GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            oField.SetValue(oTarget, oField.GetValue(oSource))
        Next
    End Sub

    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements ITradePlanTemplate.ToBinary
        WriteObject(oWriter, Me)
    End Sub

    Public Sub FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility, ByVal oReader As BinaryReader) Implements ITradePlanTemplate.FromBinary
        ' The stored fields, trade info included, are overwritten first; SetTradeInfo then puts
        ' the caller's account, symbol and time frame back.
        CopyFields(ReadObject(oReader), Me)
        ' The stored initial quantity is kept and pushed to both plans.
        SetTradeInfo(sAccountName, mfInitialQuantity, sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
    End Sub

    Public Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradePlanTemplate Implements ITradePlanTemplate.Clone
        Return Copy(Me)
    End Function

    ''' <summary>
    ''' 0 when both templates have the same name and plans.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal oTemplate As ITradePlanTemplate) As Integer Implements ITradePlanTemplate.CompareTo
        ' Name first, then the long plan, then the short plan; the first difference decides.
        Dim nCompare As Integer = String.Compare(TemplateName, oTemplate.TemplateName)
        If nCompare = 0 Then nCompare = ComparePlans(LongPlan, oTemplate.LongPlan)
        If nCompare = 0 Then nCompare = ComparePlans(ShortPlan, oTemplate.ShortPlan)
        Return nCompare
    End Function

    Private Shared Function ComparePlans(ByVal oPlan1 As ITradePlan, ByVal oPlan2 As ITradePlan) As Integer
        ' Two Nothing plans compare as 0. Nothing alone sorts first (-1), and a plan against
        ' Nothing gives 1.
        If oPlan1 Is Nothing OrElse oPlan2 Is Nothing Then Return IIf(oPlan1 Is oPlan2, 0, IIf(oPlan1 Is Nothing, -1, 1))
        ' A plan with more steps sorts after one with fewer, before any step contents are
        ' compared.
        If oPlan1.NumSteps <> oPlan2.NumSteps Then Return oPlan1.NumSteps.CompareTo(oPlan2.NumSteps)
        For nStep As Integer = 0 To oPlan1.NumSteps - 1
            ' False makes rule text compare with regard to case.
            Dim nCompare As Integer = oPlan1(nStep).CompareTo(oPlan2(nStep), False)
            If nCompare <> 0 Then Return nCompare
        Next
        Return 0
    End Function

    Public Sub SetTradeInfo(ByVal sAccountName As String, ByVal fInitialQuantity As Single, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements ITradePlanTemplate.SetTradeInfo
        msAccountName = sAccountName
        mfInitialQuantity = fInitialQuantity
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        ' Both plans are handled in one loop, and a Nothing plan is skipped. The quantity is set
        ' on the plans, not on their steps.
        For Each oPlan As ITradePlan In New ITradePlan() {LongPlan, ShortPlan}
            If oPlan IsNot Nothing Then oPlan.InitialQuantity = fInitialQuantity
        Next
    End Sub

    ''' <summary>
    ''' Each plan's steps must be valid, and the broker (oOrderSupport) must take each order's
    ''' type, action and time in force.
    ''' </summary>
    Public Function Validate(ByVal oOrderSupport As IOrderSupport, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlanTemplate.Validate
        ' The long plan is checked before the short plan, and the first failure ends the check.
        For Each oPlan As ITradePlan In New ITradePlan() {LongPlan, ShortPlan}
            If oPlan Is Nothing Then Continue For
            For nStep As Integer = 0 To oPlan.NumSteps - 1
                ' Step validation covers the step's conditions, their next steps, rules and
                ' quantity percents. It is told only whether the broker is paper-based; the two
                ' other flags are passed as False.
                If Not oPlan(nStep).Validate(nStep, oPlan.NumSteps, oOrderSupport.PaperBased, False, False, msSymbol, msExchange, sError) Then Return False
                For Each oCondition As ITradeCondition In oPlan(nStep).Conditions
                    ' Original_Sys_Exit orders skip the broker checks.
                    If oCondition.OrderType = IOrder.enuOrderType.Original_Sys_Exit Then Continue For
                    ' Type, action and time in force must all be supported for the order to pass.
                    If Not (oOrderSupport.IsOrderTypeSupported(oCondition.OrderType) AndAlso oOrderSupport.IsOrderActionSupported(oCondition.OrderType, oCondition.OrderAction) _
                            AndAlso oOrderSupport.IsOrderTIFSupported(oCondition.OrderType, oCondition.OrderTIF)) Then
                        sError = TL("Step %1: the broker doesn't take the order '%2'.", nStep + 1, oCondition.OrderDescription(""))
                        Return False
                    End If
                Next
            Next
        Next
        ' nError is written only on success; the failure paths leave it as the caller passed it.
        nError = ITradePlan.enuValidationError.None
        Return True
    End Function

    ''' <summary>
    ''' The short plan becomes the long plan's mirror: buys sell short, sells buy to cover, and
    ''' offsets above turn below.
    ''' </summary>
    Public Function CopyLongPlan(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As Boolean Implements ITradePlanTemplate.CopyLongPlan
        ' Without a long plan, the short plan is left as it is.
        If LongPlan Is Nothing Then Return False
        ' The deep copy replaces the whole short plan, so later edits to it do not reach the long
        ' plan.
        ShortPlan = Copy(LongPlan)
        ' Steps returns a new array, but its elements are the copied plan's own steps, so changes
        ' made here stick.
        For Each oStep As ITradeStep In ShortPlan.Steps
            oStep.IsLong = False
            For Each oCondition As ITradeCondition In oStep.Conditions
                ' Only Buy and Sell are mapped; any other action is kept as it is.
                Select Case oCondition.OrderAction
                    Case IOrder.enuOrderAction.Buy : oCondition.OrderAction = IOrder.enuOrderAction.Sell_Short
                    Case IOrder.enuOrderAction.Sell : oCondition.OrderAction = IOrder.enuOrderAction.Buy_To_Cover
                End Select
                oCondition.StopOffsetDirection = Mirror(oCondition.StopOffsetDirection)
                oCondition.LimitOffsetDirection = Mirror(oCondition.LimitOffsetDirection)
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' High maps to low and the reverse, and close, entry, prior and open directions swap above
    ''' with below. Each listed pair maps back onto itself, so mirroring twice restores the value.
    ''' </summary>
    Private Shared Function Mirror(ByVal nDirection As IOrder.enuOffsetDirection) As IOrder.enuOffsetDirection
        Select Case nDirection
            Case IOrder.enuOffsetDirection.enuAboveClose : Return IOrder.enuOffsetDirection.enuBelowClose
            Case IOrder.enuOffsetDirection.enuBelowClose : Return IOrder.enuOffsetDirection.enuAboveClose
            Case IOrder.enuOffsetDirection.enuAboveHigh : Return IOrder.enuOffsetDirection.enuBelowLow
            Case IOrder.enuOffsetDirection.enuBelowLow : Return IOrder.enuOffsetDirection.enuAboveHigh
            Case IOrder.enuOffsetDirection.enuAboveEntry : Return IOrder.enuOffsetDirection.enuBelowEntry
            Case IOrder.enuOffsetDirection.enuBelowEntry : Return IOrder.enuOffsetDirection.enuAboveEntry
            Case IOrder.enuOffsetDirection.enuAboveClosePrior : Return IOrder.enuOffsetDirection.enuBelowClosePrior
            Case IOrder.enuOffsetDirection.enuBelowClosePrior : Return IOrder.enuOffsetDirection.enuAboveClosePrior
            Case IOrder.enuOffsetDirection.enuAboveHighPrior : Return IOrder.enuOffsetDirection.enuBelowLowPrior
            Case IOrder.enuOffsetDirection.enuBelowLowPrior : Return IOrder.enuOffsetDirection.enuAboveHighPrior
            Case IOrder.enuOffsetDirection.enuAboveOpen : Return IOrder.enuOffsetDirection.enuBelowOpen
            Case IOrder.enuOffsetDirection.enuBelowOpen : Return IOrder.enuOffsetDirection.enuAboveOpen
        End Select
        ' Directions not listed are returned unchanged.
        Return nDirection
    End Function

End Class

''' <summary>
''' A plan: its steps run one after another from step 0, each condition naming the step that
''' follows; the plan is completed when a condition leads to step 0.
''' </summary>
<Serializable()> _
Public Class CTradePlan
    Implements ITradePlan

    ''' <summary>
    ''' The list index of a step is the value a condition's NextStep points at.
    ''' </summary>
    Private maoSteps As New List(Of ITradeStep)

    Public Property Started() As Boolean Implements ITradePlan.Started
    Public Property Completed() As Boolean Implements ITradePlan.Completed
    Public Property CurrentStep() As Integer Implements ITradePlan.CurrentStep
    Public Property PreviousStep() As Integer Implements ITradePlan.PreviousStep
    Public Property InitialOrderLevel() As Double Implements ITradePlan.InitialOrderLevel
    Public Property InitialQuantity() As Single Implements ITradePlan.InitialQuantity

    Public Sub AddStep(ByVal oStep As ITradeStep)
        maoSteps.Add(oStep)
    End Sub

    Public ReadOnly Property StartDate() As Date Implements ITradePlan.StartDate
        Get
            ' An empty plan has no start date and reports Date.MinValue.
            If maoSteps.Count = 0 Then Return Date.MinValue
            Return maoSteps(0).StartDate
        End Get
    End Property

    Public ReadOnly Property NumSteps() As Integer Implements ITradePlan.NumSteps
        Get
            Return maoSteps.Count
        End Get
    End Property

    Public ReadOnly Property Steps() As ITradeStep() Implements ITradePlan.Steps
        Get
            ' Steps returns a new array: adding to it does not change the plan, but its elements
            ' are the plan's own steps.
            Return maoSteps.ToArray()
        End Get
    End Property

    Default Public ReadOnly Property StepByIndex(ByVal nIndex As Integer) As ITradeStep Implements ITradePlan.StepByIndex
        Get
            ' An index outside 0 to NumSteps - 1 throws ArgumentOutOfRangeException.
            Return maoSteps(nIndex)
        End Get
    End Property

    ''' <summary>
    ''' The price of the plan's latest fill; before any, the initial order level, else the close of nRec.
    ''' </summary>
    Public Function GetRecentOrderLevel(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Double Implements ITradePlan.GetRecentOrderLevel
        Dim dLevel As Double
        Dim dLatest As Date = Date.MinValue
        For Each oStep As ITradeStep In maoSteps
            For Each oCondition As ITradeCondition In oStep.Conditions
                ' Because of >=, a fill with the same DateExecuted found later in step and
                ' condition order wins. For example, two fills at one time, priced 10 then 12,
                ' give 12.
                If oCondition.OrderFilled AndAlso oCondition.DateExecuted >= dLatest Then
                    dLatest = oCondition.DateExecuted
                    dLevel = oCondition.ExecutedPrice
                End If
            Next
        Next
        ' A fill at price 0 or below counts as no fill, and the search falls back.
        If dLevel > 0 Then Return dLevel
        If InitialOrderLevel > 0 Then Return InitialOrderLevel
        Return oDP.Close(nRec)
    End Function

End Class

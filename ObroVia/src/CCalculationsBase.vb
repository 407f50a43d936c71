Option Strict Off
Option Explicit On

''' <summary>
''' Base of the calculations a price series caches (CDP.GetDPCalculation): a name, a term, named
''' Single parameters, and result arrays of Single, Integer or Date that Calculate fills, one
''' entry per bar unless the calculation says otherwise. The cache key is UniqueID.
''' </summary>
Public MustInherit Class CCalculationsBase
    Implements INSCalculations

    Private msName As String
    Protected mnTerm As enuTerm = enuTerm.enuTermLong
    Protected mafParamValue() As Single
    Protected masArrayName() As String
    ''' <summary>
    ''' One slot per result array; each array lives in the slot of its own type, the others stay Nothing.
    ''' </summary>
    Protected mafArray()() As Single
    Protected manArray()() As Integer
    Protected madArray()() As Date

    ''' <summary>
    ''' asArrayType gives each result array's type: "S" Single, "I" Integer, "D" Date.
    ''' </summary>
    Protected Sub New(ByVal sName As String, ByVal afDefault() As Single, ByVal asArrayName() As String, ByVal asArrayType() As String)
        Dim nIndex As Integer
        msName = sName
        mafParamValue = afDefault
        masArrayName = asArrayName
        ReDim mafArray(asArrayName.Length - 1)
        ReDim manArray(asArrayName.Length - 1)
        ReDim madArray(asArrayName.Length - 1)
        For nIndex = 0 To asArrayName.Length - 1
            Select Case asArrayType(nIndex)
                Case "S" : mafArray(nIndex) = New Single() {}
                Case "I" : manArray(nIndex) = New Integer() {}
                Case Else : madArray(nIndex) = New Date() {}
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Computes the result arrays from the series' first NumRec bars. lStartRec is the first bar
    ''' that changed; calculations whose values depend on the whole path recompute from bar 0.
    ''' </summary>
    Public MustOverride Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)

    Private Sub INSCalculations_Calculate(ByVal oDP As IOTDP, ByVal lStartRec As Integer) Implements INSCalculations.Calculate
        Calculate(CType(oDP, CNSDPBase), lStartRec)
    End Sub

    Public ReadOnly Property Name() As String Implements INSCalculations.Name
        Get
            Return msName
        End Get
    End Property

    ''' <summary>
    ''' Name, term and every parameter value, e.g. "ZigZags_2_0": equal requests share one cache entry.
    ''' </summary>
    Public ReadOnly Property UniqueID() As String Implements INSCalculations.UniqueID
        Get
            Dim sID As String = msName & "_" & CInt(mnTerm)
            Dim fValue As Single
            For Each fValue In mafParamValue
                sID = sID & "_" & fValue.ToString(Globalization.CultureInfo.InvariantCulture)
            Next
            Return sID
        End Get
    End Property

    Public Property Term() As enuTerm Implements INSCalculations.Term
        Get
            Return mnTerm
        End Get
        Set(ByVal Value As enuTerm)
            mnTerm = Value
        End Set
    End Property

    Public ReadOnly Property NumParameters() As Short Implements INSCalculations.NumParameters
        Get
            Return CShort(mafParamValue.Length)
        End Get
    End Property

    Public Property ParameterValue(ByVal nIndex As Integer) As Single Implements INSCalculations.ParameterValue
        Get
            Return mafParamValue(nIndex)
        End Get
        Set(ByVal Value As Single)
            mafParamValue(nIndex) = Value
        End Set
    End Property

    Public ReadOnly Property NumArrays() As Short Implements INSCalculations.NumArrays
        Get
            Return CShort(masArrayName.Length)
        End Get
    End Property

    Public ReadOnly Property ArrayName(ByVal nArrayIndex As Short) As String Implements INSCalculations.ArrayName
        Get
            Return masArrayName(nArrayIndex)
        End Get
    End Property

    Public ReadOnly Property ArrayNumRec(ByVal nArrayIndex As Short) As Integer Implements INSCalculations.ArrayNumRec
        Get
            If mafArray(nArrayIndex) IsNot Nothing Then Return mafArray(nArrayIndex).Length
            If manArray(nArrayIndex) IsNot Nothing Then Return manArray(nArrayIndex).Length
            Return madArray(nArrayIndex).Length
        End Get
    End Property

    Public Property SingleData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Single Implements INSCalculations.SingleData
        Get
            Return mafArray(nArrayIndex)(lRec)
        End Get
        Set(ByVal Value As Single)
            mafArray(nArrayIndex)(lRec) = Value
        End Set
    End Property

    Public Property IntegerData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Integer Implements INSCalculations.IntegerData
        Get
            Return manArray(nArrayIndex)(lRec)
        End Get
        Set(ByVal Value As Integer)
            manArray(nArrayIndex)(lRec) = Value
        End Set
    End Property

    Public Property DateData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Date Implements INSCalculations.DateData
        Get
            Return madArray(nArrayIndex)(lRec)
        End Get
        Set(ByVal Value As Date)
            madArray(nArrayIndex)(lRec) = Value
        End Set
    End Property

    Public Function ArraySingleData(ByVal nArrayIndex As Short) As Single() Implements INSCalculations.ArraySingleData
        Return mafArray(nArrayIndex)
    End Function

    Public Function ArrayIntegerData(ByVal nArrayIndex As Short) As Integer() Implements INSCalculations.ArrayIntegerData
        Return manArray(nArrayIndex)
    End Function

    Public Function ArrayDateData(ByVal nArrayIndex As Short) As Date() Implements INSCalculations.ArrayDateData
        Return madArray(nArrayIndex)
    End Function

    Public Sub SetArraySingleData(ByVal nArrayIndex As Short, ByRef afData() As Single) Implements INSCalculations.SetArraySingleData
        mafArray(nArrayIndex) = afData
    End Sub

    Public Sub SetArrayIntegerData(ByVal nArrayIndex As Short, ByRef anData() As Integer) Implements INSCalculations.SetArrayIntegerData
        manArray(nArrayIndex) = anData
    End Sub

    Public Sub SetArrayDateData(ByVal nArrayIndex As Short, ByRef adData() As Date) Implements INSCalculations.SetArrayDateData
        madArray(nArrayIndex) = adData
    End Sub

    ''' <summary>
    ''' Lower runs first when the series recalculates everything (CDP.UpdateCalculations).
    ''' </summary>
    Public Overridable ReadOnly Property UpdateOrder() As Integer Implements INSCalculations.UpdateOrder
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Only trend-line calculations hold lines; the others give an empty line (nValid -1).
    ''' </summary>
    Public Overridable Function TrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer) As tTrendLine Implements INSCalculations.TrendLineData
        Return EmptyTrendLine()
    End Function

    Public Overridable ReadOnly Property TrendLineDataByRecord(ByVal bUpper As Boolean, ByVal lRec As Integer) As tTrendLine Implements INSCalculations.TrendLineDataByRecord
        Get
            Return EmptyTrendLine()
        End Get
    End Property

    Public Overridable Sub SetTrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer, ByRef nData As tTrendLine) Implements INSCalculations.SetTrendLineData
    End Sub

    ''' <summary>
    ''' Only the point-and-figure calculation has columns; the others give none.
    ''' </summary>
    Public Overridable Sub PointAndFigureData(ByRef atColumns As CPNFColumn(), ByRef nNumColumns As Integer, ByRef atBoxes As CPNFBox(), ByRef nNumBoxes As Integer, ByRef afData As Single()()) Implements INSCalculations.PointAndFigureData
        nNumColumns = 0
        nNumBoxes = 0
    End Sub

    Protected Shared Function EmptyTrendLine() As tTrendLine
        Dim tLine As tTrendLine
        tLine.nStart = -1 : tLine.nStop = -1 : tLine.nValid = -1 : tLine.nStopValid = -1 : tLine.nBroken = -1
        Return tLine
    End Function

    ''' <summary>
    ''' A copy with its own parameters and result arrays.
    ''' </summary>
    Public Overridable Function Clone() As CCalculationsBase
        Dim oCopy As CCalculationsBase = CType(Me.MemberwiseClone(), CCalculationsBase)
        Dim nIndex As Integer
        oCopy.mafParamValue = CType(mafParamValue.Clone(), Single())
        oCopy.mafArray = CType(mafArray.Clone(), Single()())
        oCopy.manArray = CType(manArray.Clone(), Integer()())
        oCopy.madArray = CType(madArray.Clone(), Date()())
        For nIndex = 0 To masArrayName.Length - 1
            If mafArray(nIndex) IsNot Nothing Then oCopy.mafArray(nIndex) = CType(mafArray(nIndex).Clone(), Single())
            If manArray(nIndex) IsNot Nothing Then oCopy.manArray(nIndex) = CType(manArray(nIndex).Clone(), Integer())
            If madArray(nIndex) IsNot Nothing Then oCopy.madArray(nIndex) = CType(madArray(nIndex).Clone(), Date())
        Next
        Return oCopy
    End Function

    Private Function INSCalculations_Clone() As INSCalculations Implements INSCalculations.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Sizes every result array to lNumRec, keeping earlier values, and returns the bar to start
    ''' from: lStartRec, or the old length when that is smaller (bars never computed).
    ''' </summary>
    Protected Function SizeArrays(ByVal lNumRec As Integer, ByVal lStartRec As Integer) As Integer
        Dim nIndex As Integer
        Dim lStart As Integer = Math.Max(0, lStartRec)
        For nIndex = 0 To masArrayName.Length - 1
            lStart = Math.Min(lStart, ArrayNumRec(CShort(nIndex)))
            If mafArray(nIndex) IsNot Nothing Then ReDim Preserve mafArray(nIndex)(lNumRec - 1)
            If manArray(nIndex) IsNot Nothing Then ReDim Preserve manArray(nIndex)(lNumRec - 1)
            If madArray(nIndex) IsNot Nothing Then ReDim Preserve madArray(nIndex)(lNumRec - 1)
        Next
        Return Math.Min(lStart, lNumRec)
    End Function

    ''' <summary>
    ''' Average true range with Wilder's smoothing; the first nPeriods bars average the true ranges
    ''' so far. The true range of bar 0 is its high less its low.
    ''' </summary>
    Protected Shared Function AverageTrueRange(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal lNumRec As Integer, ByVal nPeriods As Integer) As Single()
        Dim afATR(lNumRec - 1) As Single
        Dim lRec As Integer
        Dim fTR As Single
        If nPeriods < 1 Then nPeriods = 1
        For lRec = 0 To lNumRec - 1
            fTR = afHigh(lRec) - afLow(lRec)
            If lRec > 0 Then fTR = Math.Max(afHigh(lRec), afClose(lRec - 1)) - Math.Min(afLow(lRec), afClose(lRec - 1))
            If lRec = 0 Then
                afATR(lRec) = fTR
            Else
                afATR(lRec) = (afATR(lRec - 1) * (Math.Min(lRec, nPeriods - 1)) + fTR) / (Math.Min(lRec, nPeriods - 1) + 1)
            End If
        Next
        Return afATR
    End Function

End Class

Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Net long positions from the series' COT commodity data, carried onto the bars: each bar takes
''' the last report dated on or before it (0 before the first report or without COT data). No
''' parameters. Arrays (Single, per bar): 0 "Commercials", 1 "NonCommercials", 2 "NonReportable",
''' long less short of that trader group.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_DPCOTDataClassId, CCalc_DPCOTDataInterfaceId)> _
Public Class CCalc_DPCOTData
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("COTData", New Single() {}, New String() {"Commercials", "NonCommercials", "NonReportable"}, New String() {"S", "S", "S"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim oCOT As CCOTCommodityDataBase = oDP.COTCmdtyData()
    Dim adDate() As Date = oDP.ArrDate()
    Dim adReport() As Date
    Dim lRec, lReport, nGroup As Integer
    Dim afLong(2)(), afShort(2)() As Single

    SizeArrays(lNumRec, 0)
    For nGroup = 0 To 2
      Array.Clear(mafArray(nGroup), 0, lNumRec)
    Next
    If oCOT Is Nothing Then Exit Sub
    adReport = oCOT.ArrDate()
    For nGroup = 0 To 2
      afLong(nGroup) = oCOT.ArrLong(nGroup)
      afShort(nGroup) = oCOT.ArrShort(nGroup)
    Next

    lReport = -1
    For lRec = 0 To lNumRec - 1
      Do While lReport + 1 < oCOT.NumRec AndAlso adReport(lReport + 1) <= adDate(lRec)
        lReport += 1
      Loop
      If lReport >= 0 Then
        For nGroup = 0 To 2
          mafArray(nGroup)(lRec) = afLong(nGroup)(lReport) - afShort(nGroup)(lReport)
        Next
      End If
    Next
  End Sub

End Class

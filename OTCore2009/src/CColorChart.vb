Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The colour panes of a chart, one a chart zone.
''' </summary>
Public Class CColorChart

    Private ReadOnly mcolPanes As New List(Of CColorPane)

    Public ReadOnly Property NumColorPanes() As Integer
        Get
            Return mcolPanes.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As CColorPane
        Get
            Return mcolPanes(nIndex)
        End Get
    End Property

    Public Function Add(ByVal nChartZone As enuPCDChartZone, ByVal sPane As String) As CColorPane
        Dim oPane As New CColorPane(nChartZone, sPane)
        mcolPanes.Add(oPane)
        Return oPane
    End Function

    ''' <summary>
    ''' The index of the pane of nChartZone, or -1.
    ''' </summary>
    Public Function GetPaneIndex(ByVal nChartZone As enuPCDChartZone) As Integer
        Return mcolPanes.FindIndex(Function(o) o.ChartZone = nChartZone)
    End Function

    Public Sub Clear()
        mcolPanes.Clear()
    End Sub

End Class

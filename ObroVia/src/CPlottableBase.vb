Option Strict Off
Option Explicit On

''' <summary>
''' Base of what a chart template holds and plots (indicators, stops, patterns, trade plans): two
''' plottables compare by their plot type, then by name without regard to case.
''' </summary>
Public MustInherit Class CPlottableBase
    Implements INSPlottable
    Implements IComparable

    Public MustOverride ReadOnly Property Name() As String Implements INSPlottable.Name

    Public MustOverride ReadOnly Property PlotType() As enuPlotType Implements INSPlottable.PlotType

    ''' <summary>
    ''' The parameters it is computed with, by name, and the colour, width and style of each line it
    ''' draws (BradaTia.CPlottableUtil saves and loads them in a chart template).
    ''' </summary>
    Public ReadOnly Parameters As New SortedList(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public LineColor() As Integer = {}
    Public LineWidth() As Short = {}
    Public LineStyle() As enuLineStyle = {}

    Public ReadOnly Property NumLines() As Integer
        Get
            Return LineColor.Length
        End Get
    End Property

    Public Overridable Sub Dispose() Implements INSPlottable.Dispose
    End Sub

    ''' <summary>
    ''' Nothing sorts before any plottable.
    ''' </summary>
    Public Function CompareTo(ByVal oObject As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As CPlottableBase = TryCast(oObject, CPlottableBase)
        If oOther Is Nothing Then Return 1
        If PlotType <> oOther.PlotType Then Return PlotType.CompareTo(oOther.PlotType)
        Return String.Compare(Name, oOther.Name, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' How one line of the Fulcrum plot is drawn: its name, colour (Win32), width and style.
    ''' </summary>
    <Serializable()> _
    Public Structure TypeFulcrumPlotInfo
        Public sName As String
        Public nColor As Integer
        Public nWidth As Short
        Public nStyle As enuLineStyle
    End Structure

End Class

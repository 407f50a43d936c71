Option Strict Off
Option Explicit On

''' <summary>
''' What a chart plots beside the price (stops, patterns, trade plans, systems): its name and kind,
''' the parameters it is computed with and the style of each line it draws. The chart templates save
''' and load these (BradaTia.CPlottableUtil).
''' </summary>
Public Class CPlottableBase
    Implements INSPlottable

    ''' <summary>
    ''' How one of the fulcrum's lines is drawn (Long Position, Short Position, Trade Cushion,
    ''' Fulcrum Zone).
    ''' </summary>
    Public Structure TypeFulcrumPlotInfo
        Public sName As String
        Public nColor As Integer
        Public nWidth As Short
        Public nStyle As enuLineStyle
    End Structure

    Private ReadOnly msName As String
    Private ReadOnly mnPlotType As enuPlotType

    ''' <summary>
    ''' The parameters, by name.
    ''' </summary>
    Public ReadOnly Parameters As New SortedList(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public LineColor() As Integer = {}
    Public LineWidth() As Short = {}
    Public LineStyle() As enuLineStyle = {}

    Public Sub New(ByVal sName As String, ByVal nPlotType As enuPlotType, ByVal nNumLines As Integer)
        msName = sName
        mnPlotType = nPlotType
        ReDim LineColor(nNumLines - 1)
        ReDim LineWidth(nNumLines - 1)
        ReDim LineStyle(nNumLines - 1)
    End Sub

    Public ReadOnly Property Name() As String Implements INSPlottable.Name
        Get
            Return msName
        End Get
    End Property

    Public ReadOnly Property PlotType() As enuPlotType Implements INSPlottable.PlotType
        Get
            Return mnPlotType
        End Get
    End Property

    Public ReadOnly Property NumLines() As Integer
        Get
            Return LineColor.Length
        End Get
    End Property

    Public Overridable Sub Dispose() Implements INSPlottable.Dispose
    End Sub

End Class

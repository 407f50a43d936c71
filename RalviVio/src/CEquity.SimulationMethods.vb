Option Strict Off
Option Explicit On

Imports ObroVia

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("OTStrategyWizard2009")>

Partial Public Class CEquity

    ''' <summary>
    ''' The portfolio simulation methods the equity calculation offers to the Strategy Finder; the
    ''' program defines none yet, so its runs are judged by the performance statistics.
    ''' </summary>
    Public ReadOnly Property SimulationMethods() As New List(Of CSimulationMethodBase)

    ''' <summary>
    ''' The equity parameters kept in section sSection of oIni (the profile's INI), as a table of
    ''' parameter and value: the simulation methods' settings, one row for each method offered.
    ''' </summary>
    Public Sub LoadEquityParameters(ByVal oIni As BradaTia.CIni, ByVal sSection As String, ByRef oTable As DataTable)
        oTable = New DataTable(sSection)
        oTable.Columns.Add("Parameter", GetType(String))
        oTable.Columns.Add("Value", GetType(String))
        For Each oMethod As CSimulationMethodBase In SimulationMethods
            oMethod.Enabled = oIni.LoadData(sSection, oMethod.Name & " Enabled", oMethod.Enabled)
            oTable.Rows.Add(oMethod.Name & " Enabled", oMethod.Enabled)
        Next
    End Sub

End Class

' Drives the strategy finder's chart tabs: combo changes and colour picks redraw the 3D chart
' through Update3DChart, the scrollbars rotate it directly, mouse moves write the parameter values
' under the pointer into each chart's footer, and the Print menu prints whichever chart tab is
' active. The footer text is read from moExperiment.mdtStatistics and the parameter short names in
' moExperiment, so both must be filled before the hover text is meaningful. Every handler uses the
' same pattern: an exception filter gathers native exception details into NativeEx, and then
' LogError records them.
Imports System.Math
Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTVotingEngine2009
Imports RalviVio
Imports BradaTia

Partial Friend Class frmStrategyFinder
	Inherits frmBase
	
	'UPGRADE_WARNING: Event cmb3DOutput.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmb3DOutput_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmb3DOutput.SelectedIndexChanged
        ' Starts empty so the text passed to LogError still has a value if no native details are
        ' added.
        Dim NativeEx As String = String.Empty

        ' The When filter runs before the stack unwinds, so Marshal.GetExceptionPointers can still
        ' see the faulting context; if the filter returns False, this handler does not catch the
        ' exception and it moves up to the caller.
        Try
            Update3DChart()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
        End Try

    End Sub
	
	'UPGRADE_WARNING: Event cmbStyle.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmbStyle_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbStyle.SelectedIndexChanged
		Dim NativeEx As String = String.Empty
		Try
            Update3DChart()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event hscRotate.Scroll may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub hscRotate_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles hscRotate.Scroll
		Dim NativeEx As String = String.Empty
		Try
			' Sets the rotation straight from the scrollbar without rebuilding the chart data, so
			' scrolling stays cheap.
			c1cOutput3D.ChartArea.View.RotationZ = hscRotate.Value
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event vscZAxis.Scroll may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub vscZAxis_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles vscZAxis.Scroll
		Dim NativeEx As String = String.Empty
		Try
			' Inverts the bar: a value of 0 gives RotationX 90 and a value of 30 gives 60.
			c1cOutput3D.ChartArea.View.RotationX = 90 - vscZAxis.Value
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event cmd3DColor1.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmd3DColor1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3DColor1.Click
		Dim NativeEx As String = String.Empty
		Try
			Dim oIni As CIni
			oIni = New CIni
			
			' The label's BackColor holds the chosen colour. The dialog opens preset to it, and
			' the chart is redrawn only on OK, so Cancel changes nothing.
			ColorDialog1.Color = lbl3dColor1.BackColor
			ColorDialog1.AnyColor = True
			ColorDialog1.AllowFullOpen = True
			If ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				lbl3dColor1.BackColor = ColorDialog1.Color
				Update3DChart()
			End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event cmd3DColor2.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmd3DColor2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3DColor2.Click
		Dim NativeEx As String = String.Empty
		Try
			' Same flow as the first colour button, applied to the second swatch.
			ColorDialog1.Color = lbl3dColor2.BackColor
			ColorDialog1.AnyColor = True
			ColorDialog1.AllowFullOpen = True
			If ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				lbl3dColor2.BackColor = ColorDialog1.Color
				Update3DChart()
			End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event c1cOutput2D.MouseMove may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub c1cOutput2D_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1cOutput2D.MouseMove
        Dim NativeEx As String = String.Empty
        Dim n As Integer, j As Integer, i As Integer

		Try
			Dim sParams As String
			sParams = " "
			' With no statistics table, the handler leaves before touching the footer, so any
			' earlier footer text stays.
			If moExperiment.mdtStatistics Is Nothing Then
				Exit Sub
			End If
			' On success, i is the series index, j is the point index and n is the pixel distance
			' to that point. Only a point within 4 pixels on series 0 produces text.
			If c1cOutput2D.ChartGroups(0).CoordToDataIndex(eventArgs.X, eventArgs.Y, C1.Win.C1Chart.CoordinateFocusEnum.XandYCoord, i, j, n) Then
				If n <= 4 Then
					If i = 0 Then
						If j >= 0 Then
							' Bounds j so that row j of the statistics table exists before any
							' column is read.
							If j < (moExperiment.mdtStatistics.Rows.Count) Then
								' With more than five parameters, the single combined "Parameters"
								' column is shown. Otherwise the "Param 0".."Param k" columns are
								' joined with "; ". For example, with two parameters named A and B
								' and values 10 and 3, the footer reads " A: 10; B: 3", where the
								' leading space comes from the initial value. The loop reuses i,
								' which is safe because the series index is no longer needed.
								If moExperiment.Count > 5 Then
									sParams = "Parameter values: " & CStr(moExperiment.mdtStatistics.Rows(j).Item("Parameters"))
								Else
									For i = 0 To moExperiment.Count - 1
										If i > 0 Then
											sParams = sParams & "; "
										End If
										sParams = sParams & moExperiment.Item(i).ShortName & ": " & CStr(moExperiment.mdtStatistics.Rows(j).Item("Param " & CStr(i)))
									Next i
								End If
							End If
						End If
					End If
				End If
			End If
			' Reached on every hit and miss alike, so moving off a point replaces the old text
			' with a single space.
			c1cOutput2D.Footer.Text = sParams
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event c1cOutput3D.MouseMove may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub c1cOutput3D_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1cOutput3D.MouseMove
        Dim x As Single, y As Single, z As Single
        Dim NativeEx As String = String.Empty

		Try
			Dim sParams As String
			
			' Both parameter combos must select a valid index into moExperiment, because Item is
			' called with those indexes below; otherwise the footer is left unchanged.
			If cmb3DParam1.SelectedIndex >= 0 Then
				If cmb3DParam1.SelectedIndex >= moExperiment.Count Then
					Exit Sub
				End If
				If cmb3DParam2.SelectedIndex < 0 Then
					Exit Sub
				ElseIf cmb3DParam2.SelectedIndex >= moExperiment.Count Then 
					Exit Sub
				End If
			Else
				Exit Sub
			End If
			
			' Converts the pixel position to data coordinates. x is labelled with the first
			' combo's parameter, y with the second, and z with the selected output.
			If c1cOutput3D.ChartGroups(0).ChartData.CoordToDataCoord(eventArgs.X, eventArgs.Y, x, y, z) Then
				sParams = moExperiment.Item(cmb3DParam1.SelectedIndex).ShortName & ": " & CStr(x) & "; " & moExperiment.Item(cmb3DParam2.SelectedIndex).ShortName & ": " & CStr(y) & vbCrLf & cmb3DOutput.Text & ": " & CStr(z.ToString)
			Else
				' Two blank lines, matching the two-line shape of the text on success.
				sParams = " " & vbCrLf & " "
			End If
			c1cOutput3D.Footer.Text = sParams
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
		End Try
	End Sub
	
	'UPGRADE_WARNING: Event mnuPrint.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub mnuPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint.Click
        Dim NativeEx As String = String.Empty

        Try
            ' Print raises PrintPage before it returns, so the handler can be detached and the
            ' document disposed immediately afterwards.
            Dim myDoc As New System.Drawing.Printing.PrintDocument
            myDoc.DefaultPageSettings.Landscape = True
            myDoc.DocumentName = "Strategy Wizard: " & cmbStrategy.Text
            AddHandler myDoc.PrintPage, AddressOf MyPrintPage
            myDoc.Print()
            RemoveHandler myDoc.PrintPage, AddressOf MyPrintPage
            myDoc.Dispose()

            'to prevent slow report and darkened Zaxis page issue
            c1cOutput2D.Refresh()
            c1cOutput3D.Refresh()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out one page in three bands: the strategy name on top, the active chart in the middle,
    ''' and the tool name and timestamp along the bottom. For example, with a margin height of 700
    ''' and a text height f of 15, the chart starts 20 below the top margin and is 700-30-10 = 660
    ''' tall, so it ends at 680 and the footer text begins at 690. f is an Integer, so the measured
    ''' height is rounded.
    ''' </summary>
    Private Sub MyPrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim NativeEx As String = String.Empty

        Try
            'determine the size of the page
            Dim f As Integer, rectTopText As System.Drawing.Rectangle = e.MarginBounds()

            'calculate the height of the text at the top
            f = e.Graphics.MeasureString("Strategy Wizard", Font).Height

            'set the area below the text for the graph, include space for the headers
            rectTopText = New System.Drawing.Rectangle(e.MarginBounds.Left, e.MarginBounds.Top + f + 5, e.MarginBounds.Width, e.MarginBounds.Height - (f * 2) - 10)

            'draw the active chart onto the area
            If tabStrategyFinder.SelectedTab Is tabGraph2D Then
                c1cOutput2D.Draw(e.Graphics, rectTopText)
            ElseIf tabStrategyFinder.SelectedTab Is tabGraph3D Then
                c1cOutput3D.Draw(e.Graphics, rectTopText)
            Else
                ' When neither chart tab is active, nothing is drawn. HasMorePages keeps its
                ' default of False, so a blank page is printed.
                Exit Sub
            End If

            'print the title (project name)
            Dim sf As New System.Drawing.StringFormat
            ' Right-to-left direction makes the date text drawn at the right margin extend
            ' leftward from that point, so it lines up with the margin.
            sf.FormatFlags = System.Drawing.StringFormatFlags.DirectionRightToLeft
            e.Graphics.DrawString(cmbStrategy.Text, Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top)

            'print the tool name
            e.Graphics.DrawString(AppName & ": Strategy Wizard", Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom - f + 5)


            'print the date/time
            e.Graphics.DrawString(Now.ToLongDateString & " " & Now.ToLongTimeString, Font, System.Drawing.Brushes.Black, e.MarginBounds.Right, e.MarginBounds.Bottom - f + 5, sf)

            'no more pages
            e.HasMorePages = False

            sf.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), NativeEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & NativeEx, True)
        End Try
    End Sub
End Class

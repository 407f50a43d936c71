''' <summary>
''' Looks up line width, color and style for a section and item; each call takes a default value of
''' the same type as its result.
''' </summary>
<System.Runtime.InteropServices.Guid("4586C429-0B88-4492-AF4C-2A8DF53037C7")> _
Public Interface INSDisplaySettings

    Function LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short
    Function LineColor(ByVal sSection As String, ByVal sItem As String, ByVal lDefaultColor As Integer) As Integer
    Function LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As enuLineStyle) As enuLineStyle

End Interface

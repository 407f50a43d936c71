Option Strict Off
Option Explicit On

''' <summary>
''' The indicator library handed to systems, stops and indicators.
''' </summary>
Public Interface INSIndicatorLib

End Interface

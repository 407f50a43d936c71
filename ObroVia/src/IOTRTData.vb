Option Strict Off
Option Explicit On

''' <summary>
''' A symbol's real-time data source, handed to each IOTDataNotify listener.
''' </summary>
Public Interface IOTRTData

    ''' <summary>
    ''' The latest value of a real-time field (the last trade's price, its size...); dTimeStamp
    ''' gets the time it came.
    ''' </summary>
    Function GetRTFieldValue(ByVal nRTField As enuField, ByRef dTimeStamp As Date) As Double

End Interface

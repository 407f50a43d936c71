Option Strict Off
Option Explicit On

''' <summary>
''' Small general helpers.
''' </summary>
Public Module modUtility

    ''' <summary>
    ''' Brings nValue into nMin to nMax (a value below nMin becomes nMin, above nMax becomes nMax).
    ''' </summary>
    Public Sub IntRangeCheck(ByRef nValue As Integer, ByVal nMin As Integer, ByVal nMax As Integer)
        If nValue < nMin Then nValue = nMin
        If nValue > nMax Then nValue = nMax
    End Sub

End Module

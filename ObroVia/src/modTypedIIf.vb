Option Strict Off
Option Explicit On

''' <summary>
''' IIf with typed arguments and result.
''' </summary>
Public Module modTypedIIf

    ''' <summary>
    ''' tTrue when bCondition holds, else tFalse; both are evaluated, as with IIf.
    ''' </summary>
    Public Function TIIf(Of T)(ByVal bCondition As Boolean, ByVal tTrue As T, ByVal tFalse As T) As T
        If bCondition Then Return tTrue
        Return tFalse
    End Function

End Module

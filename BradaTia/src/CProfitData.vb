Option Strict Off
Option Explicit On

''' <summary>
''' A symbol's profit data: here, the adjustment that brings a mutual fund's saved prices to its
''' latest price (001's CRTData).
''' </summary>
<ComClass(CProfitDataClassId, CProfitDataInterfaceId)> _
Partial Public Class CProfitData

    ''' <summary>
    ''' The factor that takes the last saved close to the symbol's typical (latest) price; 1 when
    ''' either is unknown.
    ''' </summary>
    Public Function CalculatePriceAdjustment(ByVal fTypicalPrice As Single, ByVal fClose As Single) As Single
        If fTypicalPrice <= 0 OrElse fClose <= 0 Then Return 1
        Return fTypicalPrice / fClose
    End Function

End Class

' Property identifiers for a fulcrum line, numbered consecutively from 200 to 228, so they never
' collide with the negative ids of enuGraphProp.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("3C56005A-CBBF-4D0D-B8DA-1B8583323E80")> _
Public Enum enuFulcrumProp
	''' <summary>
	''' Trading cushion, fulcrum cushion and fulcrum line each take width, color and style in that
	''' order, at 200–202, 203–205 and 206–208.
	''' </summary>
	enuLinePropTradingCushionWidth = 200
	enuLinePropTradingCushionColor = 201
	enuLinePropTradingCushionStyle = 202
	enuLinePropFulcrumCushionWidth = 203
	enuLinePropFulcrumCushionColor = 204
	enuLinePropFulcrumCushionStyle = 205
	enuLinePropFulcrumWidth = 206
	enuLinePropFulcrumColor = 207
	enuLinePropFulcrumStyle = 208
	''' <summary>
	''' Date and price each come as a 1/2/Mid triple, at 209–211 and 212–214.
	''' </summary>
	enuLinePropDate1 = 209
	enuLinePropDate2 = 210
	enuLinePropDateMid = 211
	enuLinePropPrice1 = 212
	enuLinePropPrice2 = 213
	enuLinePropPriceMid = 214
	enuLinePropTag = 215
	enuLinePropTradingCushion = 216
	enuLinePropFulcrumCushion = 217
	enuLinePropTradingCushionUnit = 218
	enuLinePropFulcrumCushionUnit = 219
	enuLinePropTradingCushionActive = 220
	enuLinePropFulcrumCushionActive = 221
	enuLinePropATRPeriods = 222
	enuLinePropTradeCondition = 223
	enuLinePropDateActivated = 224
	enuLinePropDateExpired = 225
	enuLinePropExpired = 226
	enuLinePropEditingTradingParams = 227
	enuLinePropEndTBO = 228
End Enum

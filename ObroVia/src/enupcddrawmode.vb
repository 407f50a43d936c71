' Pen drawing modes numbered 1 through 16 with no gaps; zero is not a member, so an unset value
' matches no mode.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("94585947-C3BC-4AC9-8F3E-BFB119BBBB53")> _
Public Enum enuPCDDrawMode
	enuDrawBlack = 1
	enuDrawNotMergePen = 2
	enuDrawMaskNotPen = 3
	enuDrawNotCopyPen = 4
	enuDrawMaskPenNot = 5
	enuDrawNot = 6
	enuDrawXorPen = 7
	enuDrawNotMaskPen = 8
	enuDrawMaskPen = 9
	enuDrawNotXorPen = 10
	enuDrawNop = 11
	enuDrawMergeNotPen = 12
	enuDrawCopyPen = 13
	enuDrawMergePenNot = 14
	enuDrawMergePen = 15
	enuDrawWhite = 16
End Enum

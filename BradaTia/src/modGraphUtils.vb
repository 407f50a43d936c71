' Supplies 2-D geometry helpers on Single values and on TypePoint records with dX and dY fields:
' tolerance tests for a point near a line or segment, triangle and rectangle containment, line and
' segment intersection, clipping a line to a rectangle, snapping x ends to integers,
' zero-terminated byte-array strings, and a contrasting colour. IntersectLineRect is the one
' composite path: it tests the ends with PointInRect, finds edge crossings with IntersectRayLine
' (which confirms each crossing through PointOnSegmentEx), and picks among them with
' DisTypePoints. The module keeps no mutable state, so calls need no particular order.
Imports System.Runtime.InteropServices
Imports ObroVia

Public Module modGraphUtils
''' <summary>
''' Largest finite Single magnitude. IntersectLineRect starts its nearest-crossing search here so
''' that any real distance is smaller.
''' </summary>
Public Const FLT_CEIL As Single = 3.402823466E+38
Public Const FLT_FLOOR As Single = -3.402823466E+38
Public Const GWL_HWNDPARENT  As Int16 = -8
Public Const BOX_DIM As Int16 = 3
Public Const SELECTEDCOLOR As Int32 = &HFFFFFF40

Public Function PointOnLine(ByVal x As Single, ByVal y As Single, _
                            ByVal x0 As Single, ByVal y0 As Single, _
                            ByVal x1 As Single, ByVal y1 As Single, _
                            ByVal fTolerance As Single) As Boolean

    Const sPROCEDURE_NAME As String = "modGraphUtils.PointOnLine"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    ' The When filter calls FilterNativeException with the exception pointers before the stack
    ' unwinds, and sNatExcInfo is passed to it and later appended to the logged text. Only a True
    ' filter logs and swallows the error, and the function then returns whatever its result held,
    ' False if nothing was assigned yet. A False filter lets the exception reach the caller. Every
    ' routine in this module uses this pattern.
    Try
        Dim dDistance As Double
        
        ' Two equal end points define no line, so the test falls back to exact equality. This also
        ' keeps the square root below from being zero.
        If ((x1 = x0) And (y1 = y0)) Then
            PointOnLine = (x = x0) And (y = y0)
            
        Else
            ' Perpendicular distance to the infinite line through both points: the line equation
            ' evaluated at (x, y), divided by the segment length. Example: line (0,0)-(2,0) and
            ' point (1,0.5) give |2*0.5| / 2 = 0.5, which is inclusive against fTolerance.
            dDistance = System.Math.Abs(((y0 - y1) * x + (x1 - x0) * y + (x0 * y1 - x1 * y0)) / System.Math.Sqrt((x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0)))
        
            PointOnLine = (dDistance <= fTolerance)
            
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function

Public Function PointOnSegment(ByVal x As Single, ByVal y As Single, _
                               ByVal x0 As Single, ByVal y0 As Single, _
                               ByVal x1 As Single, ByVal y1 As Single, _
                               ByVal fTolerance As Single) As Boolean
                            
    'if point is not between the two end points then it is definitely not on the line segment
   
    Const sPROCEDURE_NAME As String = "modGraphUtils.PointOnSegment"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim fDistance As Single
        
        If ((x0 = x1) And (y0 = y1)) Then
            
            PointOnSegment = ((x = x0) And (y = y0))
            
        ElseIf (((x >= Math.Min(x0, x1) - fTolerance) And (x <= Math.Max(x0, x1) + fTolerance)) And _
                ((y >= Math.Min(y0, y1) - fTolerance) And (y <= Math.Max(y0, y1) + fTolerance))) Then
                
            ' Reached only when the point lies inside the segment's bounding box grown by
            ' fTolerance on every side; otherwise the result stays False. The box makes the ends
            ' square. For segment (0,0)-(2,0) with tolerance 0.5, the point (3,0) fails the box
            ' even though it lies on the line, while (2.4,0.1) passes with distance 0.1.
            fDistance = System.Math.Abs(((y0 - y1) * x + (x1 - x0) * y + (x0 * y1 - x1 * y0)) / System.Math.Sqrt((x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0)))
        
            PointOnSegment = (fDistance <= fTolerance)
            
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function
''' <summary>
''' Double-precision form of PointOnSegment on TypePoint records, using the same degenerate check,
''' grown bounding box and distance test. The ByRef records are only read. IntersectRayLine calls it
''' with a tolerance of 0.005.
''' </summary>
Public Function PointOnSegmentEx(ByRef tyP As TypePoint, _
                                 ByRef tyP1 As TypePoint, ByRef tyP2 As TypePoint, _
                                 ByVal dTolerance As Double) As Boolean
       
    Const sPROCEDURE_NAME As String = "modGraphUtils.PointOnSegmentEx"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim dLow As Double, dHigh As Double
        Dim dLeft As Double
        Dim dMin As Double, dMax As Double
        
        If ((tyP1.dX = tyP2.dX) And (tyP1.dY = tyP2.dY)) Then
            PointOnSegmentEx = (tyP.dX = tyP1.dX) And (tyP.dY = tyP1.dY)
            
        Else
            dMin = System.Math.Min(tyP1.dX, tyP2.dX)
            dMax = System.Math.Max(tyP1.dX, tyP2.dX)
            dLow = System.Math.Min(tyP1.dY, tyP2.dY)
            dHigh = System.Math.Max(tyP1.dY, tyP2.dY)
            
            If ((tyP.dX >= dMin - dTolerance) And (tyP.dX <= dMax + dTolerance) And _
                (tyP.dY >= dLow - dTolerance) And (tyP.dY <= dHigh + dTolerance)) Then
                
                dLeft = System.Math.Abs(((tyP1.dY - tyP2.dY) * tyP.dX + (tyP2.dX - tyP1.dX) * tyP.dY + (tyP1.dX * tyP2.dY - tyP2.dX * tyP1.dY)) / System.Math.Sqrt((tyP2.dX - tyP1.dX) * (tyP2.dX - tyP1.dX) + (tyP2.dY - tyP1.dY) * (tyP2.dY - tyP1.dY)))
            
                PointOnSegmentEx = (dLeft <= dTolerance)
                
            Else
                PointOnSegmentEx = False
                Exit Function
                
            End If
            
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function

''' <summary>
''' Rounds both x ends to whole numbers and moves the y ends so the line keeps its original x-per-y
''' ratio; all four arguments are updated in place. Math.Round sends halves to the even neighbour,
''' so 2.5 becomes 2 and 3.5 becomes 4.
''' </summary>
Public Sub RoundLineX(ByRef fX0 As Single, ByRef fY0 As Single, _
                      ByRef fX1 As Single, ByRef fY1 As Single)

    Const sPROCEDURE_NAME As String = "modGraphUtils.RoundLineX"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim fSlope As Double
        
        ' A horizontal line would divide by zero below. When both ends round to the same x, the
        ' adjustment would set fY1 equal to fY0 and collapse the line. In both cases only the x
        ' values are rounded.
        If ((fY1 = fY0) Or (System.Math.Round(fX1) = System.Math.Round(fX0))) Then
            fX0 = System.Math.Round(fX0)
            fX1 = System.Math.Round(fX1)
            Exit Sub
        End If
        
        fSlope = (fX1 - fX0) / (fY1 - fY0)
        
        fX0 = System.Math.Round(fX0)
        fX1 = System.Math.Round(fX1)
        ' Uses the already rounded x values. Example: (0.4,0)-(2.6,1) has ratio 2.2, and the x
        ' ends become 0 and 3. fY1 becomes 3 / 2.2, about 1.364, and the next line computes fY0
        ' back to (-3 + 1.364 * 2.2) / 2.2 = 0. So fY0 keeps its value up to float error, while
        ' fY1 absorbs the change.
        fY1 = ((fX1 - fX0) + fY0 * fSlope) / fSlope
        fY0 = ((fX0 - fX1) + fY1 * fSlope) / fSlope
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
   
End Sub

''' <summary>
''' Reports whether a point lies strictly inside the triangle, for either winding order. A point on
''' an edge or corner gives False.
''' </summary>
Public Function PointInsideTriangle(ByVal fX As Single, ByVal fY As Single, _
                                    ByVal fX1 As Single, ByVal fY1 As Single, _
                                    ByVal fX2 As Single, ByVal fY2 As Single, _
                                    ByVal fX3 As Single, ByVal fY3 As Single) As Boolean

    Const sPROCEDURE_NAME As String = "modGraphUtils.PointInsideTriangle"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim fD1 As Single, fD2 As Single, fD3 As Single
        
        ' Each value is the 2-D cross product of an edge with the vector from the edge's start to
        ' the point: fD1 for edge 1 to 2, fD3 for edge 2 to 3, fD2 for edge 3 to 1. The sign shows
        ' which side of that edge the point is on.
        fD1 = (fY - fY1) * (fX2 - fX1) - (fX - fX1) * (fY2 - fY1)
        fD2 = (fY - fY3) * (fX1 - fX3) - (fX - fX3) * (fY1 - fY3)
        fD3 = (fY - fY2) * (fX3 - fX2) - (fX - fX2) * (fY3 - fY2)
        
        ' Two positive products mean all three signs agree. Example: corners (0,0), (4,0), (0,4)
        ' and point (1,1) give fD1 = 4, fD3 = 8 and fD2 = 4, so the result is True. A zero on any
        ' edge makes a product zero and the result False.
        If ((fD1 * fD3 > 0) And (fD3 * fD2 > 0)) Then
            PointInsideTriangle = True
            
        Else
            PointInsideTriangle = False
            
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function

''' <summary>
''' Writes each character's Asc code into an array the caller has already sized, starting at index
''' 0, and then adds a zero byte. The array is never resized.
''' </summary>
Public Sub StringToByteArray(ByVal sVal As String, ByRef abyVal() As Byte)

    Const sPROCEDURE_NAME As String = "modGraphUtils.StringToByteArray"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim i As Int32
        
        ' Cuts a string longer than UBound so the terminator still fits. Example: an array of 0 To
        ' 9 takes a 9-character string whole, with codes at 0 to 8 and the zero at 9. A
        ' 12-character string keeps only its first 8 characters.
        If (Len(sVal) > UBound(abyVal)) Then
            sVal = Mid(sVal, 1, UBound(abyVal) - 1) 'to leave at least one byte as null char
        End If
        
        For i = 1 To Len(sVal)
            abyVal(i - 1) = Asc(Mid(sVal, i, 1))
        Next i
        ' After the loop, i is Len(sVal) + 1, so the zero lands just past the last character. An
        ' empty string writes only abyVal(0).
        abyVal(i - 1) = 0 'must have this char
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Sub

Public Function ByteArrayToString(ByRef abyVal() As Byte) As String
   
    Const sPROCEDURE_NAME As String = "modGraphUtils.ByteArrayToString"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim i As Int32, sVal As String
        
        sVal = ""
        ' Reads bytes through Chr from index 0 until the first zero byte. It stops at UBound - 1
        ' at the latest, so the last element is never read.
        For i = 0 To UBound(abyVal) - 1
            If (abyVal(i) = 0) Then Exit For
            sVal = sVal & Chr(abyVal(i))
        Next i
         
        ByteArrayToString = sVal
         
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
   
End Function

''' <summary>
''' tyR1 must hold the smaller x and y and tyR2 the larger, because the corners are not reordered.
''' If they are swapped, the result is always False.
''' </summary>
Public Function PointInRect(ByRef tyP As TypePoint, ByRef tyR1 As TypePoint, _
                            ByRef tyR2 As TypePoint, ByVal bBorders As Boolean) As Boolean

    Const sPROCEDURE_NAME As String = "modGraphUtils.PointInRect"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        ' A set bBorders counts points on the edges; a cleared one requires the point to be
        ' strictly inside. Example: rectangle (0,0)-(10,10) and point (10,5) give True with
        ' borders and False without.
        If (bBorders <> False) Then
            PointInRect = (tyP.dX >= tyR1.dX And tyP.dX <= tyR2.dX) And _
                          (tyP.dY >= tyR1.dY And tyP.dY <= tyR2.dY)
        Else
            PointInRect = (tyP.dX > tyR1.dX And tyP.dX < tyR2.dX) And _
                          (tyP.dY > tyR1.dY And tyP.dY < tyR2.dY)
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function

Public Function DisTypePoints(ByRef p1 As TypePoint, ByRef p2 As TypePoint) As Single
   
    Const sPROCEDURE_NAME As String = "modGraphUtils.DisTypePoints"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        DisTypePoints = System.Math.Sqrt(((p2.dX - p1.dX) ^ 2) + ((p2.dY - p1.dY) ^ 2))
         
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
   
End Function

Public Function IntersectLineLine(ByRef tyA1 As TypePoint, ByRef tyA2 As TypePoint, _
                                  ByRef tyB1 As TypePoint, ByRef tyB2 As TypePoint, _
                                  ByRef tyIP As TypePoint) As Boolean

    'This function copied from the book  Mathematics for 3D Game Programming and Computer Graphics By Eric Lengyel
    'page 221
    
    '==============================================================================================
    'Line-Line Intersection
    '==============================================================================================
    'Here, we are given two lines, and we simply want to determine whether they intersect
    'If they intersect, then we will need to compute the point of intersection

    ''The quantities that we test are
    'g = ((b2x-b1x)*(a1y-b1y)-(b2y-b1y)*(a1x-b1x))/((b2y-b1y)*(a2x-a1x)-(b2x-b1x)*(a2y-a1y))
    'and
    'h=((a2x-a1x)*(a1y-b1y)-(a2y-a1y)*(a1x-b1x))/((b2y-b1y)*(a2x-a1x)-(b2x-b1x)*(a2y-a1y))


    Const sPROCEDURE_NAME As String = "modGraphUtils.IntersectLineLine"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim dU0 As Double, dU1 As Double
        Dim dV0 As Double, dV1 As Double
        Dim dBeta As Double
        
        ' dU0 and dV0 are the numerators of g and h in the notes above, and dBeta is their shared
        ' denominator, the cross product of the two directions.
        dU0 = ((tyB2.dX - tyB1.dX) * (tyA1.dY - tyB1.dY)) - ((tyB2.dY - tyB1.dY) * (tyA1.dX - tyB1.dX))
        dV0 = ((tyA2.dX - tyA1.dX) * (tyA1.dY - tyB1.dY)) - ((tyA2.dY - tyA1.dY) * (tyA1.dX - tyB1.dX))
        dBeta = ((tyB2.dY - tyB1.dY) * (tyA2.dX - tyA1.dX)) - ((tyB2.dX - tyB1.dX) * (tyA2.dY - tyA1.dY))
        
        ' dBeta is zero for parallel or collinear segments, including overlapping ones, and for a
        ' zero-length segment. All of these return False and leave tyIP untouched.
        If (dBeta <> 0) Then
            
            dU1 = dU0 / dBeta   '1 Solution
            dV1 = dV0 / dBeta
            
            ' Both parameters within 0 to 1, ends included, put the crossing on both segments.
            ' Example: A (0,0)-(2,2) and B (0,2)-(2,0) give dU0 = dV0 = -4 and dBeta = -8. Both
            ' parameters are then 0.5, and tyIP = (1,1).
            If ((0 <= dU1 And dU1 <= 1) And (0 <= dV1 And dV1 <= 1)) Then
                
                tyIP.dX = tyA1.dX + (dU1 * (tyA2.dX - tyA1.dX))
                tyIP.dY = tyA1.dY + (dU1 * (tyA2.dY - tyA1.dY))
                IntersectLineLine = True
                
            Else
                IntersectLineLine = False
                
            End If
            
        Else
            IntersectLineLine = False
            
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
   
End Function

''' <summary>
''' Treats both pairs as infinite lines, so any non-zero dBeta returns True with the crossing,
''' however far beyond the points it lies. Example: A (0,0)-(1,1) and B (3,0)-(3,1) give dU1 = 3 and
''' tyIP = (3,3).
''' </summary>
Public Function IntersectRayRay(ByRef tyA1 As TypePoint, ByRef tyA2 As TypePoint, _
                                ByRef tyB1 As TypePoint, ByRef tyB2 As TypePoint, _
                                ByRef tyIP As TypePoint) As Boolean

    Const sPROCEDURE_NAME As String = "modGraphUtils.IntersectRayRay"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim dU0 As Double, dU1 As Double
        Dim dV0 As Double
        Dim dBeta As Double
        
        dU0 = ((tyB2.dX - tyB1.dX) * (tyA1.dY - tyB1.dY)) - ((tyB2.dY - tyB1.dY) * (tyA1.dX - tyB1.dX))
        dV0 = ((tyA2.dX - tyA1.dX) * (tyA1.dY - tyB1.dY)) - ((tyA2.dY - tyA1.dY) * (tyA1.dX - tyB1.dX))
        dBeta = ((tyB2.dY - tyB1.dY) * (tyA2.dX - tyA1.dX)) - ((tyB2.dX - tyB1.dX) * (tyA2.dY - tyA1.dY))
        
        If (dBeta = 0) Then
            IntersectRayRay = False
            
        Else
            dU1 = dU0 / dBeta
            tyIP.dX = tyA1.dX + (dU1 * (tyA2.dX - tyA1.dX))
            tyIP.dY = tyA1.dY + (dU1 * (tyA2.dY - tyA1.dY))
            IntersectRayRay = True
                
        End If
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function

''' <summary>
''' Intersects the infinite line through tyA1 and tyA2 with the segment tyB1-tyB2. The crossing is
''' found as in IntersectRayRay, then accepted only if it lies on the B segment.
''' </summary>
Public Function IntersectRayLine(ByRef tyA1 As TypePoint, ByRef tyA2 As TypePoint, _
                                 ByRef tyB1 As TypePoint, ByRef tyB2 As TypePoint, _
                                 ByRef tyIP As TypePoint) As Boolean
                                
    Const sPROCEDURE_NAME As String = "modGraphUtils.IntersectRayLine"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        Dim dU0 As Double, dU1 As Double
        Dim dV0 As Double
        Dim dBeta As Double
        
        dU0 = ((tyB2.dX - tyB1.dX) * (tyA1.dY - tyB1.dY)) - ((tyB2.dY - tyB1.dY) * (tyA1.dX - tyB1.dX))
        dV0 = ((tyA2.dX - tyA1.dX) * (tyA1.dY - tyB1.dY)) - ((tyA2.dY - tyA1.dY) * (tyA1.dX - tyB1.dX))
        dBeta = ((tyB2.dY - tyB1.dY) * (tyA2.dX - tyA1.dX)) - ((tyB2.dX - tyB1.dX) * (tyA2.dY - tyA1.dY))
            
        If (dBeta = 0) Then
            IntersectRayLine = False
            
        Else
            dU1 = dU0 / dBeta
            tyIP.dX = tyA1.dX + (dU1 * (tyA2.dX - tyA1.dX))
            tyIP.dY = tyA1.dY + (dU1 * (tyA2.dY - tyA1.dY))
            ' tyIP is written even when this returns False, so callers must check the result
            ' first. The 0.005 tolerance is absolute, in coordinate units.
            IntersectRayLine = PointOnSegmentEx(tyIP, tyB1, tyB2, 0.005)
            
        End If
      
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
  
End Function

''' <summary>
''' Clips the line through tyP1 and tyP2 to the rectangle, smaller corner first as PointInRect
''' needs. An end strictly inside is kept, and an outside end is replaced by an edge crossing.
''' Because crossings are found on the infinite line, a segment stopping short of the rectangle can
''' still return True with the crossings of its extension.
''' </summary>
Public Function IntersectLineRect(ByRef tyP1 As TypePoint, ByRef tyP2 As TypePoint, _
                                  ByRef tyR1 As TypePoint, ByRef tyR2 As TypePoint, _
                                  ByRef tyPI1 As TypePoint, ByRef tyPI2 As TypePoint) As Boolean


    Const sPROCEDURE_NAME As String = "modGraphUtils.IntersectLineRect"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Dim nIntersect As Int16 'number of intersects
    
    Try
        Dim tyPR(0 To 4) As TypePoint, tyIP(0 To 3) As TypePoint
        Dim bIntersect(0 To 3) As Boolean
        Dim iI As Int16
        Dim bP1InRect As Boolean, bP2InRect As Boolean
        
        bP1InRect = PointInRect(tyP1, tyR1, tyR2, False)
        bP2InRect = PointInRect(tyP2, tyR1, tyR2, False)
        If (((bP1InRect))) And (bP2InRect) Then
            tyPI1.dX = tyP1.dX
            tyPI1.dY = tyP1.dY
            tyPI2.dX = tyP2.dX
            tyPI2.dY = tyP2.dY
            IntersectLineRect = True
            Exit Function
        
        End If
        
        ' The first corner is repeated at index 4, so edge iI always runs from tyPR(iI) to tyPR(iI
        ' + 1).
        tyPR(0).dX = tyR1.dX: tyPR(0).dY = tyR1.dY
        tyPR(1).dX = tyR1.dX: tyPR(1).dY = tyR2.dY
        tyPR(2).dX = tyR2.dX: tyPR(2).dY = tyR2.dY
        tyPR(3).dX = tyR2.dX: tyPR(3).dY = tyR1.dY
        tyPR(4).dX = tyR1.dX: tyPR(4).dY = tyR1.dY   'pad
        
        For iI = 0 To 3
            ' A line through a corner can register on both edges meeting there. tyIP(iI) may be
            ' filled even when bIntersect(iI) is False, so every later read checks bIntersect.
            bIntersect(iI) = IntersectRayLine(tyP1, tyP2, tyPR(iI), tyPR(iI + 1), tyIP(iI))
            If (bIntersect(iI)) Then
                nIntersect = nIntersect + 1
            End If
        
        Next
        If (nIntersect = 0) Then
            IntersectLineRect = False
            Exit Function
            
        End If
        
        Dim fMinDif As Double, fDif As Double, iMinVertex As Int16
        
        iMinVertex = -1
        ' An outside tyP1 takes the crossing nearest to it, and iMinVertex records that edge.
        ' Example: rectangle (0,0)-(10,10) and line (-5,5)-(15,5) cross at (0,5) and (10,5), and
        ' the horizontal edges are parallel. tyPI1 becomes (0,5), at distance 5 rather than 15.
        If (Not (bP1InRect)) Then
            fMinDif = FLT_CEIL
            For iI = 0 To 3
                If (bIntersect(iI)) Then
                    fDif = DisTypePoints(tyP1, tyIP(iI))
                    If (fDif < fMinDif) Then
                        fMinDif = fDif
                        tyPI1.dX = tyIP(iI).dX
                        tyPI1.dY = tyIP(iI).dY
                        iMinVertex = iI
                    End If
                End If
            Next
            
        Else
            tyPI1.dX = tyP1.dX
            tyPI1.dY = tyP1.dY
            
        End If
        
        If (Not (bP2InRect)) Then
            fMinDif = FLT_CEIL
            For iI = 0 To 3
            
                ' The edge used for tyP1 is skipped unless it is the only crossing. iMinVertex
                ' stays -1 when tyP1 is inside, so every crossing is then eligible. In the example
                ' above, tyPI2 becomes (10,5).
                If (bIntersect(iI)) And ((nIntersect = 1) Or (iI <> iMinVertex)) Then
                    fDif = DisTypePoints(tyP2, tyIP(iI))
                    If (fDif < fMinDif) Then
                        fMinDif = fDif
                        tyPI2.dX = tyIP(iI).dX
                        tyPI2.dY = tyIP(iI).dY
                    End If
                End If
            Next
            
        Else
            tyPI2.dX = tyP2.dX
            tyPI2.dY = tyP2.dY
            
        End If
        IntersectLineRect = True
        
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
   
End Function

''' <summary>
''' Each channel below &amp;H80 becomes &amp;HFF and each at or above it becomes 0, giving a
''' contrasting opaque colour.
''' </summary>
Public Function HighLightColor(ByVal lColor As Int32) As Int32

    Const sPROCEDURE_NAME As String = "modGraphUtils.HighLightColor"
    
    Dim sNatExcInfo As String
    sNatExcInfo = String.Empty
    
    Try
        ' Clearing the top byte keeps lColor non-negative, so the divisions and Mod below yield
        ' channel values from 0 to 255.
        lColor = lColor And &HFFFFFF            'ignore the alpha channel values
        
        Dim iR As Int32, iG As Int32, iB As Int32
        
        iR = (lColor \ &H10000) Mod &H100       'red
        iG = (lColor \ &H100) Mod &H100         'green
        iB = (lColor \ &H1) Mod &H100           'blue
        
        iB = IIf(iB < &H80, &HFF, 0)
        iG = IIf(iG < &H80, &HFF, 0)
        iR = IIf(iR < &H80, &HFF, 0)
                            
        ' All channels at 0 come from a light colour. Setting iB to 255 turns &HFFFFFF into
        ' &HFF0000FF instead of a result with no channel set.
        If ((iR = 0) And (iG = 0) And (iB = 0)) Then
                iB = 255                                    'blue
                
        ElseIf (iB = 255) And (iG = 255) And (iR = 255) Then
                iR = 64
                
        End If
        
        ' -&H1000000 is &HFF000000, so alpha is always FF; iR goes back to bits 16-23 and iB to
        ' bits 0-7. Example: &H102030 turns all channels to FF, then iR = 64, giving &HFF40FFFF.
        HighLightColor = -&H1000000 + iR * &H10000 + iG * &H100 + iB
         
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatExcInfo)
        Call LogError(ex, Err.Number, Err.Description, _
         ex.StackTrace & _
         vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
        vbNewLine & sNatExcInfo, False)
    End Try
    
End Function

End Module

Option Strict Off
Option Explicit On

''' <summary>
''' The chart's drawing surface as the graph classes see it.
''' </summary>
Public Interface IOTPicture

    ''' <summary>
    ''' Loads a bitmap as a texture and returns its handle; nTransparent is the colour drawn as clear.
    ''' </summary>
    Function LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparent As Integer) As Integer

End Interface

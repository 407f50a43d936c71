Option Strict Off
Option Explicit On

''' <summary>
''' Describes a script-language function to the script editor's function browser: its short
''' name, the plottable class behind it, its group, default arguments, description, the price
''' fields it reads and how its values read as longs and shorts.
''' </summary>
<AttributeUsage(AttributeTargets.Method, AllowMultiple:=False, Inherited:=False)> _
Public Class CProperty
  Inherits Attribute

  ''' <summary>
  ''' How a function's values are shown or read. Several names mean the same and share a value.
  ''' </summary>
  Public Enum enuLongsShorts
    None = 0
    NoLongsShorts = None
    NotApplipcable = None
    Longs = 1
    [Long] = Longs
    LongsOnly = Longs
    Shorts = 2
    [Short] = Shorts
    ShortsOnly = Shorts
    Both = 3
    BothLongsShorts = Both
    LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH
    PRICE_ABOVE_BULLISH_BELOW_BEARISH
    Suppress
    Mandatory
    avConstant
    binIndicator
    binLongs
    binShorts
    clpLongs
    clpShorts
    clpLongsShorts
    clpYoYo
    Ints
    Two
    Three
    Eight
    lsCharacterLong
    lsCharacterWidth
    lsCharacterBackLeft
    lsCharacterBL2BR
  End Enum

  Private ReadOnly msName As String
  Private ReadOnly msProgID As String
  Private ReadOnly msGroup As String
  Private ReadOnly msDefaults As String
  Private ReadOnly msDescription As String
  Private ReadOnly msFields As String
  Private ReadOnly mnLongsShorts As enuLongsShorts

  ''' <summary>
  ''' sName: the indicator's short name ("BOL_LOWER"); sProgID: its plottable class
  ''' ("OTIndi2009.CBollingerBands"); sGroup: "Indicator", "Plugins", "Market Breadth"...;
  ''' sDefaults: default arguments ("50,2,3,14"); sFields: price fields read ("H,L,C").
  ''' </summary>
  Public Sub New(ByVal sName As String, Optional ByVal sProgID As String = "", Optional ByVal sGroup As String = "", _
      Optional ByVal sDefaults As String = "", Optional ByVal sDescription As String = "", Optional ByVal sFields As String = "", _
      Optional ByVal nLongsShorts As enuLongsShorts = enuLongsShorts.None)
    msName = sName
    msProgID = sProgID
    msGroup = sGroup
    msDefaults = sDefaults
    msDescription = sDescription
    msFields = sFields
    mnLongsShorts = nLongsShorts
  End Sub

  Public ReadOnly Property Name() As String
    Get
      Return msName
    End Get
  End Property

  Public ReadOnly Property ProgID() As String
    Get
      Return msProgID
    End Get
  End Property

  Public ReadOnly Property Group() As String
    Get
      Return msGroup
    End Get
  End Property

  Public ReadOnly Property Defaults() As String
    Get
      Return msDefaults
    End Get
  End Property

  Public ReadOnly Property Description() As String
    Get
      Return msDescription
    End Get
  End Property

  Public ReadOnly Property Fields() As String
    Get
      Return msFields
    End Get
  End Property

  Public ReadOnly Property LongsShorts() As enuLongsShorts
    Get
      Return mnLongsShorts
    End Get
  End Property
End Class

''' <summary>
''' Marks a method as a function of the script language, so the editor lists it.
''' </summary>
<AttributeUsage(AttributeTargets.Method, AllowMultiple:=False, Inherited:=False)> _
Public Class COTLanguageFunctionsAttribute
  Inherits Attribute
End Class

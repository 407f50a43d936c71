' Declares the COM-visible contract for a named trade plan template that holds a long plan and a
' short plan. Templates are written with ToBinary and restored with FromBinary. FromBinary also
' receives the account, symbol and timeframe, a stops collection, and a utility object, and Clone
' and CopyLongPlan take that same collection and utility.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("53034322-38D9-4C5D-BB80-55C68311BE1E")> _
Public Interface ITradePlanTemplate
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    ''' <summary>
    ''' The reader must be positioned where a matching ToBinary call started writing, since both
    ''' sides walk the same binary stream.
    ''' </summary>
    Sub FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal colStops As System.Collections.SortedList, ByVal oOTUtility As IOTUtility, ByVal oReader As System.IO.BinaryReader)
    Function Clone(ByVal colStops As System.Collections.SortedList, ByVal oOTUtility As IOTUtility) As ITradePlanTemplate
    Overloads Function CompareTo(ByVal oTemplate As ITradePlanTemplate) As Integer
    Sub SetTradeInfo(ByVal sAccountName As String, ByVal fInitialQuantity As Single, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    ''' <summary>
    ''' Returns the outcome as a Boolean, with an error code in nError and a message in sError, both
    ''' passed back ByRef.
    ''' </summary>
    Function Validate(ByVal oOrderSupport As IOrderSupport, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean
    Function CopyLongPlan(ByVal colStops As System.Collections.SortedList, ByVal oOTUtility As IOTUtility) As Boolean
    Property TemplateName() As String
    Property LongPlan() As ITradePlan
    Property ShortPlan() As ITradePlan
End Interface

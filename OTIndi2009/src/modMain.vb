' Shared project constants, colour values, entry points into the native OTIndi2009.dll, and a Jet
' OLE DB connection string prefix. Each Declare binds a VB name ending in CPP to the export named
' in its Alias. Inputs and outputs are passed ByRef as one Single, so the native side receives the
' address of that element. Callers pass the first element of an array, and the DLL reads or writes
' lNumRec contiguous values from there. Every output array must already be sized to at least
' lNumRec before the call.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Math
Imports ObroVia
Imports BradaTia

Friend Module modMain

  ''' <summary>
  ''' Names of the project, used as descriptive strings.
  ''' </summary>
  Friend Const PROJECT_NAME As String = "Indicator Library"
  Friend Const PROJECT_NAME_SHORT As String = "Indi"
  Friend Const PROJECT_NAMESPACE As String = "OTIndi2009"
  ''' <summary>
  ''' Path of the strong-name key file, kept as a string constant.
  ''' </summary>
  Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\Indicators.snk"

  ''' <summary>
  ''' 999999 is below 2^24, so it is stored exactly as a Single and compares equal when read back.
  ''' </summary>
  Public Const IGNOREFILTERPARAM As Single = 999999

  ''' <summary>
  ''' Colours use the VB byte order &amp;HBBGGRR, so the red channel sits in the lowest byte. For
  ''' example, &amp;HFF&amp; has red at 255 and green and blue at 0. The trailing &amp; marks a Long
  ''' literal, which converts to Integer without loss here.
  ''' </summary>
  Public Const DARKGREY As Integer = &H808080
  ''' <summary>
  ''' &amp;H80FF has red at FF and green at 80, so it has more green than DARKRED does.
  ''' </summary>
  Public Const BRIGHTRED As Integer = &H80FF
  Public Const DARKRED As Integer = &HFF&
  Public Const DARKDARKRED As Integer = &H80&
  Public Const GREEN As Integer = &HC000&
  Public Const DARKGREEN As Integer = &H8000&
  Public Const WHITE As Integer = &HFFFFFF


  ''' <summary>
  ''' Under VB.NET's Declare defaults, strings are marshalled as ANSI and the call uses the
  ''' platform's standard calling convention. The Integer result is returned unchanged to the
  ''' caller.
  ''' </summary>
  Friend Declare Function indAccumDistCPP Lib "OTIndi2009.dll" Alias "indAccumDist" _
                    (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, _
                     ByRef afVolume As Single, ByRef afAccumDist As Single, _
                     ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' This call has four output arrays after the period. Each must be sized to lNumRec, because the
  ''' DLL writes all of them.
  ''' </summary>
  Friend Declare Function indADXCPP Lib "OTIndi2009.dll" Alias "indADX" _
                        (ByRef afHigh As Single, ByRef afLow As Single, _
                         ByRef afClose As Single, ByVal nPeriods As Integer, _
                         ByRef afAccumDist As Single, ByRef afPlusDIp As Single, ByRef afMinusDIp As Single, ByRef afADXR As Single, _
                         ByVal lNumRec As Integer) As Integer
  Friend Declare Function indBearPowerCPP Lib "OTIndi2009.dll" Alias "indBearPower" _
                        (ByRef afLow As Single, ByRef afExpMovAvg As Single, _
                         ByRef afBearPower As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indBullPowerCPP Lib "OTIndi2009.dll" Alias "indBullPower" _
                        (ByRef afHigh As Single, ByRef afExpMovAvg As Single, _
                         ByRef afBullPower As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indCCICPP Lib "OTIndi2009.dll" Alias "indCci" _
                        (ByRef afHigh As Single, ByRef afLow As Single, _
                         ByRef afClose As Single, ByVal nPeriods As Integer, _
                         ByRef afCCI As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indCCINirvanaCPP Lib "OTIndi2009.dll" Alias "indCciNirvana" _
                        (ByRef afHigh As Single, ByRef afLow As Single, _
                         ByRef afClose As Single, ByVal nPeriods As Integer, _
                         ByRef afCCI As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indChaikinOscCPP Lib "OTIndi2009.dll" Alias "indChaikinOsc" _
                    (ByRef afHigh As Single, ByRef afLow As Single, _
                     ByRef afClose As Single, ByRef afVolume As Single, _
                     ByRef afChaikinOsc As Single, ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' The first parameter is the input series, whatever its name. Any price array can be passed.
  ''' </summary>
  Friend Declare Function indExpMovAvgCPP Lib "OTIndi2009.dll" Alias "indExpMovAvg" _
                    (ByRef afHigh As Single, ByVal lPeriod As Integer, _
                     ByRef afExpMovAvg As Single, ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' Takes two periods and writes one output series.
  ''' </summary>
  Friend Declare Function indMacdCPP Lib "OTIndi2009.dll" Alias "indMacd" _
                (ByRef afHigh As Single, ByVal nPeriod1 As Integer, _
                 ByVal nPeriod2 As Integer, ByRef afMACD As Single, _
                 ByVal lNumRec As Integer) As Integer
  Friend Declare Function indMomentumCPP Lib "OTIndi2009.dll" Alias "indMomentum" _
                (ByRef afClose As Single, ByVal nPeriods As Integer, _
                 ByRef afMomentum As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indMoneyFlowIndexCPP Lib "OTIndi2009.dll" Alias "indMoneyFlowIndex" _
                    (ByRef afHigh As Single, ByRef afLow As Single, _
                     ByRef afClose As Single, ByRef afVolume As Single, _
                     ByVal nPeriods As Integer, ByRef afMOneyFlowIndex As Single, _
                     ByVal lNumRec As Integer) As Integer
  Friend Declare Function indNegVolIndexCPP Lib "OTIndi2009.dll" Alias "indNegVolIndex" _
              (ByRef afClose As Single, ByRef afVolume As Single, _
               ByRef afNegVolIndex As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indPosVolIndexCPP Lib "OTIndi2009.dll" Alias "indPosVolIndex" _
              (ByRef afClose As Single, ByRef afVolume As Single, _
               ByRef afPosVolIndex As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indOnBalanceVolCPP Lib "OTIndi2009.dll" Alias "indOnBalanceVol" _
                (ByRef afClose As Single, ByRef afVolume As Single, _
                  ByRef afOnBalanceVol As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indPriceRateOfChangeCPP Lib "OTIndi2009.dll" Alias "indPriceRateOfChange" _
            (ByRef afClose As Single, ByVal nPeriods As Integer, _
             ByRef afPriceRateOfChange As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indRelStrengthIndexCPP Lib "OTIndi2009.dll" Alias "indRelStrengthIndex" _
            (ByRef afClose As Single, ByVal nPeriods As Integer, _
             ByRef afRelStrengthIndex As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indSimpleMovAvgCPP Lib "OTIndi2009.dll" Alias "indSimpleMovAvg" _
            (ByRef afHigh As Single, ByVal lPeriod As Integer, _
             ByRef afMovAvg As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indStdErrRegCPP Lib "OTIndi2009.dll" Alias "indStdErrReg" _
              (ByRef afClose As Single, ByVal nPeriods As Integer, _
               ByRef afStdErrReg As Single, ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' Takes three periods in this order: K, K slowing, then D. It fills two output arrays, afPercK
  ''' and afPercD.
  ''' </summary>
  Friend Declare Function indStochasticCPP Lib "OTIndi2009.dll" Alias "indStochastic" _
  (ByRef afHigh As Single, ByRef afLow As Single, _
   ByRef afClose As Single, ByVal nKPeriods As Integer, _
   ByVal nKSlowingPeriods As Integer, ByVal nDPeriods As Integer, _
   ByRef afPercK As Single, ByRef afPercD As Single, _
   ByVal lNumRec As Integer) As Integer
  Friend Declare Function indTrixCPP Lib "OTIndi2009.dll" Alias "indTrix" _
    (ByRef afClose As Single, ByVal nPeriods As Integer, _
     ByRef afTrix As Single, ByVal lNumRec As Integer) As Integer
  Friend Declare Function indTrixMomentumCPP Lib "OTIndi2009.dll" Alias "indTrixMomentum" _
    (ByRef afClose As Single, ByVal nPeriods As Integer, _
     ByRef afTrixMomentum As Single, ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' Unlike most declarations here, lNumRec is not last: nType follows it. Callers must match this
  ''' order exactly, because Declare binds by position.
  ''' </summary>
  Friend Declare Function indVolAccumulationCPP Lib "OTIndi2009.dll" Alias "indVolAccumulation" _
                 (ByRef afOpen As Single, ByRef afClose As Single, _
                  ByRef afHigh As Single, ByRef afLow As Single, _
                  ByRef afVolume As Single, ByVal nPeriods As Integer, _
                  ByRef afVolAccumulation As Single, ByVal lNumRec As Integer, _
                  ByVal nType As Integer) As Integer
  ''' <summary>
  ''' Two periods are applied to volume alone.
  ''' </summary>
  Friend Declare Function indVolOscCPP Lib "OTIndi2009.dll" Alias "indVolOsc" _
                  (ByRef afVolume As Single, ByVal nPeriods1 As Integer, _
                   ByVal nPeriods2 As Integer, ByRef afVolOsc As Single, _
                   ByVal lNumRec As Integer) As Integer
  Friend Declare Function indWeightedMovAvgCPP Lib "OTIndi2009.dll" Alias "indWeightedMovAvg" _
                    (ByRef afHigh As Single, ByVal lPeriod As Integer, _
                     ByRef afWeightedMovAvg As Single, ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' The fifth argument receives the output, whatever its name. This declaration mirrors the inputs
  ''' of indWILLR in CIndicatorLibBase.
  ''' </summary>
  Friend Declare Function indWILLRCPP Lib "OTIndi2009.dll" Alias "indWILLR" _
   (ByRef afHigh As Single, ByRef afLow As Single, _
    ByRef afClose As Single, ByVal nPeriods As Integer, _
    ByRef afExpMovAvg As Single, ByVal lNumRec As Integer) As Integer
  ''' <summary>
  ''' Peaks and valleys come back in Integer arrays rather than Single, and fScalePercent is passed
  ''' by value. Both output arrays need room for up to lNumRec entries.
  ''' </summary>
  Friend Declare Function indZigZagOldCPP Lib "OTIndi2009.dll" Alias "indZigZagOld" _
                    (ByRef afHigh As Single, ByRef afLow As Single, ByVal fScalePercent As Single, _
                     ByRef anPeaks As Integer, ByRef anValleys As Integer, _
                     ByVal lNumRec As Integer) As Integer

  ''' <summary>
  ''' A date literal with only a time gets the default date part, so this constant equals the
  ''' default Date value (Date.MinValue).
  ''' </summary>
  Friend Const DATE_INVALID As Date = #12:00:00 AM#

  ''' <summary>
  ''' A Jet OLE DB connection string that ends with "Data Source=", so callers append the database
  ''' file path. Mode=Share Deny None lets other connections open the same file at the same time.
  ''' </summary>
  Friend Const gsDSN As String = "Provider=""Microsoft.Jet.OLEDB.4.0"";" _
      & "Jet OLEDB:Engine Type=5;" _
      & "Jet OLEDB:Compact Without Replica Repair=False;" _
      & "Jet OLEDB:Create System Database=False;" _
      & "Jet OLEDB:Database Locking Mode=1;" _
      & "Jet OLEDB:Don't Copy Locale on Compact=False;" _
      & "Jet OLEDB:Encrypt Database=False;" _
      & "Jet OLEDB:Global Bulk Transactions=1;" _
      & "Jet OLEDB:Global Partial Bulk Ops=2;" _
      & "Jet OLEDB:Registry Path=;" _
      & "Jet OLEDB:SFP=False;" _
      & "Jet OLEDB:System database=;" _
      & "Extended Properties=;" _
      & "Mode=Share Deny None;" _
      & "Persist Security Info=False;" _
      & "Data Source="

End Module

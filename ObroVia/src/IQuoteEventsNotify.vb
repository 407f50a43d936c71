' Receiver for streamed quotes: a Name plus four callbacks, each taking one IQuoteManager
' structure ByRef; options and level-one data share TypeQuote.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("8BC52710-A34F-46C3-AB95-0FF880F47591")>
Public Interface IQuoteEventsNotify

#Region "Properties"
    ReadOnly Property Name() As String

#End Region

#Region "Functions/Methods"

    Sub IncLevel2Data(ByRef tL2Quote As IQuoteManager.TypeLevel2Quote)

    Sub IncOptionData(ByRef tOptQuote As IQuoteManager.TypeQuote)

    Sub IncQuoteData(ByRef tQuote As IQuoteManager.TypeQuote)

    Sub IncTSData(ByRef tTSQuote As IQuoteManager.TypeTSQuote)

#End Region

End Interface

''' <summary>
''' Supplies shared defaults for a symbol's country, exchange and type, a catch-all symbol label,
''' and a helper that joins a symbol's four attributes into one hyphen-separated key string.
''' </summary>
Friend Class CFulcrumUtil
	#Region "Shared Functions"
	Friend Shared ReadOnly Property AllSymbols() As String
		Get
			Return "ALL Symbols"
		End Get
	End Property
	Friend Shared ReadOnly Property DefaultCountry() As String
		Get
			Return "US"
		End Get
	End Property
	Friend Shared ReadOnly Property DefaultExchange() As String
		Get
			Return "NYSE"
		End Get
	End Property
	Friend Shared ReadOnly Property DefaultSymbolType() As ObroVia.enuSymbolType
		Get
			Return ObroVia.enuSymbolType.Equity
		End Get
	End Property
	Friend Shared Function CollectionKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As ObroVia.enuSymbolType) As String
		' CStr turns the enum into its number, so "IBM", "US", "NYSE" and Equity give
		' "IBM-US-NYSE-" followed by Equity's numeric value.
		Return sSymbol & "-" & sCountry & "-" & sExchange & "-" & CStr(nSymbolType)
	End Function
	#End Region
End Class

''' <summary>
''' Holds the project name constant and the states for stepping through a forex symbol's currencies,
''' contributor and forward rate.
''' </summary>
Module modGeneral
    Friend Const PROJECT_NAME As String = "Nirvana Symbols Translation Utility"

    Public Enum enuForexSymbolState
        enuNone = 0
        enuFirstCurrency = 1
        enuCurrencySeparator = 2
        enuSecondCurrency = 3
        enuContributorSeparator = 4
        enuContributor = 5
        enuForwardRateSeparator = 6
        enuForwardRate = 7
        enuEndOfSymbol = 8
    End Enum


End Module

' Declares the COM contract for a trading account. It covers identity and bank details, morning
' and current balance figures, permissions by asset class, a commission schedule and a numbered
' list of cash transactions. The commission schedule is set whole through SetCommissions and read
' back through Commissions. Transactions are added, edited and deleted by number, and read through
' the default indexer or the Transactions array. Clone returns a new instance, while
' CopyProperties overwrites an existing one from a source. The IComparable base lets accounts be
' sorted.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The fixed Guid keeps the interface identity stable for COM clients, so it must not change while
''' compiled callers depend on it.
''' </summary>
<Guid("A4EBE1D2-001C-4F0D-922C-B5AEF7E72756")> _
Public Interface IAccount
    Inherits IComparable

#Region "Enums and Structures"

    ''' <summary>
    ''' Members start at 1, so an enuAccountType field left at its default of 0 names no member.
    ''' </summary>
    <Guid("FC8D7E41-46C6-47DC-8AEA-0509127BD405")> _
    Enum enuAccountType
        enuCash = 1
        enuMargin = 2
        enuGame = 3
    End Enum

    <Guid("A6154F76-9010-4BB4-A0C5-D1507112EC93")> _
    Enum enuCommissionReference
        enuShareContract = 1
        enuTrade = 2
    End Enum

    ''' <summary>
    ''' Each asset class has its own rate and calculation method: stocks, funds, options and
    ''' futures. Stocks and futures also carry a reference of share/contract or trade. The maximum,
    ''' minimum and incremental settings each sit beside their own enabled flag.
    ''' </summary>
    <Guid("23F84133-5E66-4BF5-A49D-EDF385D89704")> _
    Structure TypeAccountCommission
        Dim dCommissionStocks As Double
        Dim nCommissionTypeStocks As enuCalculationMethod
        Dim nCommissionReferenceStocks As enuCommissionReference
        ''' <summary>
        ''' VariantBool marshals the flag as a 16-bit VARIANT_BOOL (-1 or 0) for COM callers, not as
        ''' a 4-byte BOOL.
        ''' </summary>
        <MarshalAs(UnmanagedType.VariantBool)> Dim bMaxCommissionEnabled As Boolean
        Dim dMaxCommission As Double
        Dim nMaxCommissionType As enuCalculationMethod
        <MarshalAs(UnmanagedType.VariantBool)> Dim bMinCommissionEnabled As Boolean
        Dim dMinCommission As Double
        <MarshalAs(UnmanagedType.VariantBool)> Dim bIncrementalCommissionEnabled As Boolean
        Dim dIncrementalCommission As Double
        Dim nIncrementalCommissionType As enuCalculationMethod
        Dim nIncrementalCommissionLimit As Integer
        Dim dCommissionFunds As Double
        Dim nCommissionTypeFunds As enuCalculationMethod
        Dim dCommissionOptions As Double
        Dim nCommissionTypeOptions As enuCalculationMethod
        Dim dCommissionFutures As Double
        Dim nCommissionTypeFutures As enuCalculationMethod
        Dim nCommissionReferenceFutures As enuCommissionReference
    End Structure

    <Guid("36B3C6AA-F1F1-424F-8AA9-C0436CC79BEB")> _
    Enum enuTaxType
        enuTaxable = 1
        enuTaxDeferred = 2
        enuPaper = 3
    End Enum

    <Guid("6C99F384-7E19-4790-8FB4-8439E1D45914")> _
    Enum enuTransactionType
        enuDeposit = 1
        enuWithdrawal = 2
        enuFee = 3
    End Enum

    <Guid("E598556A-535E-477D-813B-1B863D2A818F")> _
    Structure TypeAccountTransaction
        Dim dTransDate As Date
        Dim nTransType As enuTransactionType
        Dim dAmount As Double
        ''' <summary>
        ''' Marshaled as a COM BSTR so the memo crosses the interop boundary as an automation
        ''' string.
        ''' </summary>
        <MarshalAs(UnmanagedType.BStr)> Dim sMemo As String
    End Structure

#End Region

#Region "Methods"

    Function Clone() As IAccount

    Sub CopyProperties(ByVal oAccountSource As IAccount)

    ''' <summary>
    ''' The structure is passed ByRef, so it is not copied on the call and the implementation may
    ''' write to the caller's variable.
    ''' </summary>
    Sub SetCommissions(ByRef tCommissions As TypeAccountCommission)

    Sub AddTransaction(ByVal dTransDate As Date, _
                       ByVal nTransType As enuTransactionType, _
                       ByVal dAmount As Double, _
                       ByVal sMemo As String)

    ''' <summary>
    ''' Addresses an entry by number in the same way as DeleteTransaction, and replaces its date,
    ''' type, amount and memo together.
    ''' </summary>
    Sub EditTransaction(ByVal nTransactionNumber As Integer, _
                        ByVal dTransDate As Date, _
                        ByVal nTransType As enuTransactionType, _
                        ByVal dAmount As Double, _
                        ByVal sMemo As String)

    Sub DeleteTransaction(ByVal nTransactionNumber As Integer)
    Sub ClearTransactions()

#End Region

#Region "Properties"

    Property AccountName As String
    Property AccountNumber As String
    Property AccountType As enuAccountType
    Property DefaultAccount As Boolean
    Property Bank As String
    Property Branch As String
    Property Credit As Double  '*** negative only
    Property CurrentBP As Double
    Property CurrentCash As Double
    Property CurrentEquity As Double
    Property LongPositionsValue As Double
    Property ShortPositionsValue As Double
    Property TotalPositionsValue As Double
    Property CurrentExcess As Double
    Property CustomerInfo As String
    Property Loaded As Boolean
    Property RealizedPL As Double
    Property RequireNotificationConfirmation As Boolean
    Property Margin As Double
    Property MorningBP As Double
    Property MorningCash As Double
    Property MorningEquity As Double
    Property MorningExcess As Double
    Property MorningOvernightBP As Double
    Property OpeningBalance As Double
    Property QuantityToday As Single
    Property TaxType As enuTaxType
    Property TradesToday As Integer
    Property PermedForEquities As Boolean
    Property PermedForFutures As Boolean
    Property PermedForForex As Boolean
    Property PermedForOptions As Boolean
    ''' <summary>
    ''' TypeAccountCommission is a structure, so reading this returns a copy. Editing that copy
    ''' leaves the account unchanged until it is passed back through SetCommissions.
    ''' </summary>
    ReadOnly Property Commissions As TypeAccountCommission
    ReadOnly Property NumTransactions As Integer
    ''' <summary>
    ''' Being Default lets callers write oAccount(n). The returned structure is a copy, so changes
    ''' go through EditTransaction.
    ''' </summary>
    Default ReadOnly Property Transaction(ByVal nIndex As Integer) As TypeAccountTransaction
    ReadOnly Property Transactions() As TypeAccountTransaction()

#End Region

End Interface

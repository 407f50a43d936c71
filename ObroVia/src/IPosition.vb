Option Explicit On
Option Strict On

''' <summary>
''' Inherits the non-generic IComparable, so positions can be sorted through CompareTo(Object).
''' The ordering comes from the implementation.
''' </summary>
<System.Runtime.InteropServices.Guid("B6317843-9934-4212-A8D5-DED5CD2E0EC5")>
Public Interface IPosition
    Inherits IComparable




#Region "Functions/Methods"

    ''' <summary>
    ''' Clone returns a new IPosition. CopyProperties fills this instance from a source instead.
    ''' </summary>
    Function Clone() As IPosition

    Sub CopyProperties(ByVal oPositionSource As IPosition)

    ''' <summary>
    ''' The parameters match the fields of TypePositionTransaction, one for one and in the same
    ''' order.
    ''' </summary>
    Sub AddTransaction(ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dAmount As Double)

    ''' <summary>
    ''' Edit and Delete address an existing entry by nTransNumber. Add takes no number.
    ''' </summary>
    Sub EditTransaction(ByVal nTransNumber As Integer, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dAmount As Double)

    Sub DeleteTransaction(ByVal nTransNumber As Integer)

#End Region

#Region "Transaction Structures"
    ''' <summary>
    ''' This is a value type, so Transaction(nIndex) and Transactions hand back copies. Stored
    ''' entries change only through EditTransaction.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("A9189ACB-5790-4D04-BD49-C5E3E122E51B")>
    Structure TypePositionTransaction
        Dim dTransDate As Date
        Dim nOrderAction As IOrder.enuOrderAction
        Dim nOrderType As IOrder.enuOrderType
        ''' <summary>
        ''' Quantity is a Single, while price, commission and amount are Doubles.
        ''' </summary>
        Dim fQuantity As Single
        Dim dPrice As Double
        Dim dCommission As Double
        Dim dAmount As Double


    End Structure
#End Region

#Region "Properties"
    Property AccountName() As String

    Property Symbol() As String

    Property Country() As String

    Property Exchange() As String

    Property SymbolType() As enuSymbolType

    ''' <summary>
    ''' PriceFactor is a Double here, matching IProfitData.PriceFactor.
    ''' </summary>
    Property PriceFactor() As Double

    Property Margin() As Double

    Property Advisor() As Integer

    Property Memo() As String

    Property Periodicity() As enuPeriodicity        'always. Never needed for regular symbols in order to be compatible with adjustments

    Property Compression() As Short                'always

    Property EntryDate() As Date                    'always

    Property ExitDate() As Date                     'always

    Property EntryPrice() As Double                 'always

    Property ExitPrice() As Double                  'always

    Property BarEntryDate() As Date                 'bar date for EntryDate timestamp

    Property BarExitDate() As Date

    Property LastPrice() As Double

    ''' <summary>
    ''' Quantities are Singles, the same type as the transaction quantity.
    ''' </summary>
    Property AggregateQuantity() As Single          'Sum of pending order quantities plus active total quantity (both long and short)

    Property CloseableQuantity() As Single          'Total long OR short quantity including carried over from prior days whichever is greater

    Property PendingBuyQuantity() As Single

    Property PendingSellQuantity() As Single

    Property BarsInTrade() As Integer               'number of bars from entrydate until exitdate

    Property OrderPrice() As Double                 'price of a pending order

    Property CurrentPL() As Double

    Property RealizedPL() As Double                 'the amount attributed to the other sales portion, closed profit

    Property CurrentCommission() As Double          'The current total commission lot for the current position

    ReadOnly Property NumTransactions() As Integer

    ''' <summary>
    ''' As the default property, position(i) reads a transaction directly.
    ''' </summary>
    Default ReadOnly Property Transaction(ByVal nIndex As Integer) As TypePositionTransaction

    ReadOnly Property Transactions() As TypePositionTransaction()

#End Region

End Interface

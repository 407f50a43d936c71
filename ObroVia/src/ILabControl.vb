''' <summary>
''' Drives a lab session that starts at a date with capital, can be continued, advanced by one bar
''' at a given periodicity and compression, and ended.
''' </summary>
<System.Runtime.InteropServices.Guid("C0189155-65FA-4945-87AB-6DD8FB7C0ADA")> _
Public Interface ILabControl
    Inherits IDisposable

    Sub StartLabSession(ByVal dStartDate As Date, ByVal dStartingCapital As Double)
    Sub ContinueLabSession()
    Sub EndLabSession()
    Sub AdvanceBar(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    ReadOnly Property Client() As IBrokerClient

    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Sub ShowNotifications()

End Interface

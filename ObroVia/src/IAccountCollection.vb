' Declares a name-keyed collection of accounts, with one account marked as default.
' GetAccountNames fills a caller array ByRef and returns a count. SetDefaultAccount reports its
' outcome as a Boolean.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("04048BCF-3B4A-4BBA-B38A-4158F20253AB")> _
Public Interface IAccountCollection

    Sub ClearAccounts()
    Sub RemoveAccount(ByVal sAccountName As String)
    Function ContainsAccount(ByVal sAccountName As String) As Boolean
    Sub AddAccount(ByVal sAccountName As String, _
                   ByVal oAccount As IAccount)
    Function GetAccountNames(ByRef asAccountNames() As String) As Integer
    Function SetDefaultAccount(ByVal sAccountName As String) As Boolean

    ''' <summary>
    ''' The default property allows oAccounts("name") lookups, and it is writable as well as
    ''' readable.
    ''' </summary>
    Default Property Account(ByVal sAccountName As String) As IAccount
    ReadOnly Property DefaultAccount As IAccount
    ReadOnly Property Accounts() As IAccount()
    ReadOnly Property NumAccounts As Integer

End Interface

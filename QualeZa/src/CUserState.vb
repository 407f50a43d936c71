Option Strict Off
Option Explicit On

''' <summary>
''' One asynchronous call of CFOLIOfnWS: the completion handler puts the response in Data and then
''' sets Completed, which the waiting call polls.
''' </summary>
Friend Class CUserState
    Public Data As Object
    Public Completed As Boolean
End Class

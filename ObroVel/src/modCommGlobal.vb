''' <summary>
''' Values the gateway sends with a login.
''' </summary>
Public Module modCommGlobal

    ''' <summary>
    ''' How often the gateway's administrator message is to be shown.
    ''' </summary>
    Public Enum enuMessageFrequency As Byte
        enuNever = 0
        enuOnce = 1
        enuEveryLogin = 2
    End Enum

End Module

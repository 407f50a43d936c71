Option Strict Off
Option Explicit On

''' <summary>
''' Where the program is and what it is called.
''' </summary>
Public Module modAppUtils

    ''' <summary>
    ''' The program's folder, without a closing separator.
    ''' </summary>
    Public Function AppPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

    ''' <summary>
    ''' The name of the program's executable (OT2009), without extension.
    ''' </summary>
    Public Function AppName() As String
        Dim oEntry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        Return If(oEntry Is Nothing, "OT2009", oEntry.GetName().Name)
    End Function

    ''' <summary>
    ''' The product's name as the program reports it to its services: its executable's name.
    ''' </summary>
    Public Function GetProductName() As String
        Return AppName()
    End Function

End Module

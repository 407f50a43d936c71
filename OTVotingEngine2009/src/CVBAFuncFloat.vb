Option Strict Off
Option Explicit On

Imports ObroVia
Imports OTVBA2009

''' <summary>
''' A compiled script function that gives one value a bar (a float array): project, module and
''' function are all named by the script's name.
''' </summary>
Friend Class CVBAFuncFloat
    Implements IDisposable

    Private msFuncName As String

    Public Sub New(ByVal sFuncName As String)
        msFuncName = sFuncName
    End Sub

    ''' <summary>
    ''' Runs the function on oDP; False when it isn't compiled or gives no values.
    ''' </summary>
    Public Function GetFloatData(ByVal oDP As CNSDPBase, ByVal oIndiLib As CIndicatorLibBase, ByRef afValues() As Single) As Boolean
        Dim oCompiler As CVBCompiler = CIDE.GetInstance().GetCompiler(msFuncName)
        Dim oResult As Object = Nothing
        If oCompiler Is Nothing OrElse Not oCompiler.Compiled Then Return False
        If Not oCompiler.InvokeIntoAssembly("_mod" & msFuncName, msFuncName, True, New Object() {}, oResult) Then Return False
        If Not TypeOf oResult Is Array Then Return False
        afValues = CType(oResult, Array).Cast(Of Object)().Select(Function(v) CSng(v)).ToArray()
        Return afValues.Length = oDP.NumRec
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

''' <summary>
''' A stop whose rule is a script (the trade plan's VBA stops); it can run once the script is compiled.
''' </summary>
Friend Class CVBAStop
    Inherits CStopBase

    Public Sub New(ByVal sScriptName As String)
        ShortName = sScriptName
    End Sub

    Public Overrides ReadOnly Property Compiled() As Boolean
        Get
            Dim oCompiler As CVBCompiler = CIDE.GetInstance().GetCompiler(ShortName)
            Return oCompiler IsNot Nothing AndAlso oCompiler.Compiled
        End Get
    End Property

End Class

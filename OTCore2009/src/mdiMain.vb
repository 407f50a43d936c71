' Sets up the main window's partial class: the constructor builds designer controls and the main
' menu, then attaches closing, move and resize handlers.
Imports ObroVia

Partial Public Class mdiMain
    Implements IOTProcessStatus

    ''' <summary>
    ''' VB bounds are inclusive, so this holds five PictureBox slots, indices 0 to 4.
    ''' </summary>
    Private mpicToolpad(4) As PictureBox
    Private mfTPPX As Single = 15.0F
    Private mfTPPY As Single = 15.0F

    Public Sub New()
        InitializeComponent()
        BuildMainMenu()
        AddHandler Me.FormClosing, AddressOf mdiMain_FormClosing
        AddHandler Me.Move, AddressOf mdiMain_Move
        AddHandler Me.Resize, AddressOf mdiMain_Resize
    End Sub
End Class

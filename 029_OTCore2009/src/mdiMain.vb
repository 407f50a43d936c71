Imports ObroVia

<ComClass("DC98EBE4-E8A7-4C0A-A1F6-574D2C87E156", "A3575734-7962-4696-BBCC-241772701490")> _
Partial Public Class mdiMain
    Implements IOTProcessStatus

    ''' <summary>
    ''' Upper bound 4 gives five slots, indexes 0 through 4.
    ''' </summary>
    Private mpicToolpad(4) As PictureBox
    Private mfTPPX As Single = 15.0F
    Private mfTPPY As Single = 15.0F

    Public Sub New()
        InitializeComponent()
        ' Wired after InitializeComponent, so events raised during form setup skip these handlers.
        AddHandler Me.FormClosing, AddressOf mdiMain_FormClosing
        AddHandler Me.Move, AddressOf mdiMain_Move
        AddHandler Me.Resize, AddressOf mdiMain_Resize
    End Sub
End Class

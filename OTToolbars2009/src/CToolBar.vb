Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' One toolbar: its window, the place of each button for every size and orientation (in half-icon
''' units), the modes it is allowed in, and its current size, orientation and alignment.
''' </summary>
Friend Class CToolBar

    Private ReadOnly mbToolbar As Boolean
    Private moForm As Form
    Private ReadOnly mcolPos As New Dictionary(Of String, Dictionary(Of Control, RectangleF))
    Private ReadOnly mcolAllowed As New Dictionary(Of enuMode, String)
    Private mnSize As enuTB_Size = enuTB_Size.TB_ICON_ONLY
    Private mnOrientation As enuTB_Orientation = enuTB_Orientation.TB_HORIZ

    ''' <summary>
    ''' bToolbar: a toolbar window of this library (TB_TOOLBAR), else a window of the program (TB_FORM).
    ''' </summary>
    Public Sub New(ByVal bToolbar As Boolean)
        mbToolbar = bToolbar
    End Sub

    Public Property Form() As Form
        Get
            Return moForm
        End Get
        Friend Set(ByVal value As Form)
            moForm = value
        End Set
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return CType(moForm, frmTBBase).TBName
        End Get
    End Property

    Public Property Align() As enuTB_Align

    Public Property Size() As enuTB_Size
        Get
            Return mnSize
        End Get
        Set(ByVal value As enuTB_Size)
            mnSize = value
            Arrange()
        End Set
    End Property

    ''' <summary>
    ''' TB_HORIZ or TB_VERT.
    ''' </summary>
    Friend Property Orientation() As enuTB_Orientation
        Get
            Return mnOrientation
        End Get
        Set(ByVal value As enuTB_Orientation)
            mnOrientation = value
            Arrange()
        End Set
    End Property

    Public Property Vertical() As Boolean
        Get
            Return mnOrientation = enuTB_Orientation.TB_VERT
        End Get
        Set(ByVal value As Boolean)
            Orientation = If(value, enuTB_Orientation.TB_VERT, enuTB_Orientation.TB_HORIZ)
        End Set
    End Property

    ''' <summary>
    ''' Places oCtrl at (fX, fY), fWidth by fHeight half-icons, when the toolbar has this size and orientation.
    ''' </summary>
    Friend Sub SetPos(ByVal nSize As enuTB_Size, ByVal nOrientation As enuTB_Orientation, ByVal oCtrl As Control, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
        Dim sKey As String = nSize & "," & nOrientation
        If Not mcolPos.ContainsKey(sKey) Then mcolPos(sKey) = New Dictionary(Of Control, RectangleF)
        mcolPos(sKey)(oCtrl) = New RectangleF(fX, fY, fWidth, fHeight)
    End Sub

    ''' <summary>
    ''' The toolbar is allowed in mode nMode, at the edges sAlign names (L, R, T, B).
    ''' </summary>
    Public Sub Allow(ByVal nMode As enuMode, ByVal sAlign As String)
        mcolAllowed(nMode) = sAlign
    End Sub

    ''' <summary>
    ''' Shows the buttons of the current size and orientation where SetPos put them, hides the others,
    ''' and fits the window round them.
    ''' </summary>
    Friend Sub Arrange()
        Dim frm As frmTBBase = TryCast(moForm, frmTBBase)
        If frm Is Nothing Then Exit Sub
        Dim colPos As Dictionary(Of Control, RectangleF) = Nothing
        If Not mcolPos.TryGetValue(mnSize & "," & mnOrientation, colPos) Then colPos = New Dictionary(Of Control, RectangleF)
        Dim szClient As New Size(0, 0)
        For Each colLayout As Dictionary(Of Control, RectangleF) In mcolPos.Values
            For Each oCtrl As Control In colLayout.Keys
                Dim rPos As RectangleF
                If colPos.TryGetValue(oCtrl, rPos) Then
                    oCtrl.Bounds = New Rectangle(TB_BORDER + CInt(rPos.X * TB_SIZE_X / 2), TB_BORDER + CInt(rPos.Y * TB_SIZE_Y / 2), CInt(rPos.Width * TB_SIZE_X / 2), CInt(rPos.Height * TB_SIZE_Y / 2))
                    oCtrl.Visible = True
                    szClient = New Size(Math.Max(szClient.Width, oCtrl.Right + TB_BORDER), Math.Max(szClient.Height, oCtrl.Bottom + TB_BORDER))
                Else
                    frm.HideControl(oCtrl, False)
                End If
            Next
        Next
        frm.ClientSize = szClient
        frm.ResizeTB()
    End Sub

End Class

' Holds the toolbar library's shared state and helpers: the module-wide toolbar, form, persistence
' and security objects, the two host interfaces, and the layout constants and enums used to size
' and place toolbar icons and toolpads. Get_TB_BORDER_SIDE picks a side border width by toolbar
' style, and MaxVal returns the larger of two values. Three image helpers follow. One encodes an
' image as PNG and sends its bytes through a messaging component, one writes it to a rotating set
' of four files under the application folder, and one reads an image back from a path. All three
' log exceptions that pass the native-exception filter.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Module modMain

    'Class Identification Info
    Friend Const PROJECT_NAME As String = "Toolbar Library"

    'Assembly Level Data
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\Toolbars.snk"

    ''' <summary>
    ''' This field is constructed when the module is first used, like goSecurity; the remaining
    ''' object fields are left Nothing here.
    ''' </summary>
    Friend goFLToolBar As New CToolBar(False)
    Friend gaoPicToolPad() As INSToolPad = Nothing 'Array of Toolpad Picture Boxes

    Friend Const TB_MODEBAR_SIZE_X As Single = 53.333332!

    'set these constants to make toolbar Icons
    Friend Const TB_SIZE_X As Integer = 25
    Friend Const TB_SIZE_Y As Integer = 24
    Friend Const TB_SPACE As Integer = 1
    Friend Const TB_BORDER As Integer = 3
    Private Const TB_BORDER_SIDE As Integer = 5
    Private Const TB_BORDER_SIDE_FLAT As Integer = 12

    'Used for shifting Toolpads {eg Ctrl + Right Arrow}
    Friend Const TB_OFFSET As Single = 6.666666666!

    Friend Const CAPTION_HEIGHT As Single = 13.333333!

    Friend Const TITLEHEIGHT As Integer = 15

    'Icon Overlap
    Friend Const TB_ICON_OVERLAP_SIZE_X As Single = 25.0!
    Friend Const TB_ICON_OVERLAP_SIZE_Y As Single = 24.0!

    'frmTBMain Toolpads
    Friend Const TOOLPADBORDER As Single = 3#
    Friend Const TOOLPADSIZEX As Single = 34
    Friend Const TOOLPADSIZEY As Single = 33
    Friend Const TOOLSIZEX As Single = 12
    Friend Const TOOLSIZEY As Single = 11.5!

    <Guid("5B5E0AD3-BD6D-4315-97B9-12E7D5D0305E")> Enum enuTB_Align
        'Leave 0 Free for Floating Floating Status
        TB_FLOATING = 0
        TB_ALIGN_TOP = 1
        TB_ALIGN_BOTTOM = 2
        TB_ALIGN_LEFT = 3
        TB_ALIGN_RIGHT = 4
    End Enum

    Friend Enum enuTB_Type
        TB_TOOLBAR = 1
        TB_FORM = 2
    End Enum

    <Guid("D014DF18-80AF-4868-8278-556C72FB3080")> Public Enum enuTB_Size 'Keep 1 bit!
        TB_ICON_TEXT = 0
        TB_ICON_ONLY = 1
    End Enum

    Friend Enum enuTB_Orientation
        TB_HORIZ = 3
        TB_VERT = 4
        TB_FLOAT = 5
        TB_REDRAW = 6
    End Enum

    Friend goIni As BradaTia.CIni

    'Public and Module Level Public Forms
    Friend gfrmToolbars As frmToolBars
    Friend gfrmTBRemote As frmTBRemote

    Friend goPersist As CPersistToolBar
    Friend goSecurity As New CSecurity

    Public goToolBars As CToolBars

    Public goOTCallBack As INSToolbarsInfo
    Public goToolbarExecute As INSToolbarExecute

    Enum enuToolbarStyle
        enuClassic = 0
        enuFlat = 1
    End Enum

    ''' <summary>
    ''' Classic style gives 5 and flat gives 12; any other value also gets 12.
    ''' </summary>
    Friend Function Get_TB_BORDER_SIDE(ByVal nStyle As enuToolbarStyle) As Integer
        Select Case nStyle
            Case enuToolbarStyle.enuClassic
                Return TB_BORDER_SIDE
            Case enuToolbarStyle.enuFlat
                Return TB_BORDER_SIDE_FLAT
            Case Else
                Return TB_BORDER_SIDE_FLAT
        End Select
    End Function
    ''' <summary>
    ''' When f1 equals f2 the second argument is returned, which holds the same value.
    ''' </summary>
    Friend Function MaxVal(ByVal f1 As Single, ByVal f2 As Single) As Single
        If f1 > f2 Then Return f1 Else Return f2

    End Function


    ''' <summary>
    ''' The image is encoded as PNG into a memory stream, and its bytes are copied out and handed to
    ''' an asynchronous send. Caught failures are only logged, since the Sub returns nothing.
    ''' </summary>
    Public Sub SendImgToSWLive(ByVal oImage As System.Drawing.Image)
        Dim strAppName As String = String.Empty
        Try
            Dim m1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim oAppComm As BradaTia.CSWLiveAppComm = New BradaTia.CSWLiveAppComm()
            oImage.Save(m1, System.Drawing.Imaging.ImageFormat.Png)

            'Array containing image bytes
            Dim imageBytes(CInt(m1.Length - 1)) As Byte
            ' ToArray copies the stream's full contents whatever its position is, so the whole PNG
            ' written above is sent.
            imageBytes = m1.ToArray()

            'Send Message via SWLive Messaging Control
            oAppComm.SendImageAsynch(imageBytes)

            m1.Close()
            m1.Dispose()

        Catch oEx As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, strAppName)
            ObroVia.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + strAppName)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the image as PNG to one of four slot files under the application folder, creating the
    ''' folder when it is missing, and returns the full path written; a caught exception yields
    ''' Nothing.
    ''' </summary>
    Public Function SaveImage(ByVal oImage As System.Drawing.Image) As String
        Dim strAppName As String = String.Empty
        Try
            Dim strPath As String
            strPath = BradaTia.modAppUtils.AppPath() & "\_NSImg\"
            If Not System.IO.Directory.Exists(strPath) Then
                System.IO.Directory.CreateDirectory(strPath)
            End If
            Static nImgCounter As Integer
            ' The Static counter keeps its value between calls and cycles 1, 2, 3, 0. Starting
            ' from 0, the first call writes _NsImg1.png, the fourth writes _NsImg0.png and the
            ' fifth reuses _NsImg1.png, so at most four such files exist at once.
            If nImgCounter = 3 Then nImgCounter = 0 Else nImgCounter = nImgCounter + 1
            ' Any existing file in the slot is removed before the new one is written, so the slot
            ' holds only the latest image.
            If System.IO.File.Exists(strPath & "_NsImg" & nImgCounter & ".png") Then
                System.IO.File.Delete(strPath & "_NsImg" & nImgCounter & ".png")
            End If
            ' Through a FileStream: Image.Save(path) hands the path to GDI+ as it is, where Mono maps no "\".
            Using oFile As New System.IO.FileStream(strPath & "_NsImg" & nImgCounter & ".png", System.IO.FileMode.Create)
                oImage.Save(oFile, System.Drawing.Imaging.ImageFormat.Png)
            End Using
            Return strPath & "_NsImg" & nImgCounter & ".png"

        Catch oEx As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, strAppName)
            ObroVia.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + strAppName)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Image.FromFile keeps the file open until the returned image is disposed. An image loaded
    ''' from a SaveImage path should therefore be disposed before that slot comes round again. A
    ''' caught exception yields Nothing.
    ''' </summary>
    Public Function LoadImage(ByVal spath As String) As System.Drawing.Image
        Dim strAppName As String = String.Empty
        Try
            Dim oImg As System.Drawing.Image = Image.FromFile(spath)
            Return oImg

        Catch oEx As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, strAppName)
            ObroVia.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + strAppName)
            Return Nothing
        End Try
    End Function
End Module

Imports System.Runtime.InteropServices
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "摄像头与图像处理库"
    Declare Function CAMAPI_CameraCount Lib "CamApi.dll" () As Integer
    ''' <summary>
    ''' Byte and Integer arrays in these declarations reach the native side as a pointer to their
    ''' first element, with no length unless a size argument is passed too, as here, so a caller
    ''' must allocate each array large enough before the call.
    ''' </summary>
    Declare Function CAMAPI_CameraName Lib "CamApi.dll" (ByVal id As Integer, ByVal name() As Byte, ByVal size As Integer) As Integer
    Declare Function CAM_GetDevPID Lib "CamApi.dll" (ByVal id As Integer, ByVal pid() As Byte) As Integer
    Declare Function CAM_GetDevCount Lib "CamApi.dll" () As Integer
    Declare Function CAM_EnumFormat Lib "CamApi.dll" (ByVal id As Integer, ByVal formats() As Integer, ByVal path() As Byte) As Integer
    ''' <summary>
    ''' The native side keeps only a function pointer to the callback delegate, so the caller has to
    ''' hold a reference to it for as long as the preview can call it, or the garbage collector may
    ''' reclaim it.
    ''' </summary>
    Declare Function previewDeviceA Lib "CamApi.dll" (ByVal id As Integer, ByVal mode As Integer, ByVal w As Integer, ByVal h As Integer, ByVal callback As CamCallFunc) As Integer
    Declare Function previewDeviceB Lib "CamApi.dll" (ByVal id As Integer, ByVal mode As Integer, ByVal w As Integer, ByVal h As Integer, ByVal callback As CamCallFunc) As Integer
    Declare Function CloseDeviceA Lib "CamApi.dll" () As Integer
    Declare Function CloseDeviceB Lib "CamApi.dll" () As Integer
    ''' <summary>
    ''' Every argument after prop is ByRef, so the native side can write into the caller's
    ''' variables; anything written to an expression passed here is lost.
    ''' </summary>
    Declare Function CAM_ProGetA Lib "CamApi.dll" (ByVal prop As Integer, ByRef min As Integer, ByRef max As Integer, ByRef stepping As Integer, ByRef defaultValue As Integer, ByRef flags As Integer, ByRef value As Integer) As Integer
    ''' <summary>
    ''' In this class prop 0 is set from TrackBar亮度 with flags 0, and to 亮度默认值 with flags 2.
    ''' </summary>
    Declare Function CAM_ProSetA Lib "CamApi.dll" (ByVal prop As Integer, ByVal value As Integer, ByVal flags As Integer) As Integer
    Declare Function CAM_CtlGetA Lib "CamApi.dll" (ByVal ctl As Integer, ByRef min As Integer, ByRef max As Integer, ByRef stepping As Integer, ByRef defaultValue As Integer, ByRef flags As Integer, ByRef value As Integer) As Integer
    ''' <summary>
    ''' Declare statements are Public by default, so the explicit Public changes nothing. Control 4
    ''' is set here with flags 1 when CheckBox自动曝光 is checked, and with flags 0 for a value from
    ''' TrackBar曝光 or 曝光默认值.
    ''' </summary>
    Public Declare Function CAM_CtlSetA Lib "CamApi.dll" (ByVal ctl As Integer, ByVal value As Integer, ByVal flags As Integer) As Integer
    Declare Function CAM_showDLGA Lib "CamApi.dll" () As Integer
    Declare Function CAM_showDLGB Lib "CamApi.dll" () As Integer
    Declare Function ManualFocus Lib "CamApi.dll" () As Integer
    Declare Function ManualFocusB Lib "CamApi.dll" () As Integer
    Declare Function initdll Lib "CamApi.dll" () As Integer

    Declare Function getbuf Lib "ImgProc.dll" (ByVal size As Integer) As IntPtr
    ''' <summary>
    ''' A second getbuf overload bound to the entry point getbufcopy; VB chooses between the two by
    ''' argument list, so getbuf(size) and getbuf(buf, frame, w, h) reach different native
    ''' functions.
    ''' </summary>
    Declare Function getbuf Lib "ImgProc.dll" Alias "getbufcopy" (ByVal buf() As Byte, ByVal frame As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    Declare Function getbuf2 Lib "ImgProc.dll" (ByVal size As Integer) As IntPtr
    Declare Function getptr Lib "ImgProc.dll" (ByVal buf() As Byte) As IntPtr
    Declare Function rora0 Lib "ImgProc.dll" (ByVal src As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal dst As IntPtr) As Integer
    Declare Function rora90 Lib "ImgProc.dll" (ByVal src As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal dst As IntPtr) As Integer
    Declare Function rora180 Lib "ImgProc.dll" (ByVal src As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal dst As IntPtr) As Integer
    Declare Function rora270 Lib "ImgProc.dll" (ByVal src As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal dst As IntPtr) As Integer
    Declare Function toGray8Bit Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Declare Function otsu Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal x1 As Integer, ByVal y1 As Integer) As Integer
    Declare Function toBlackWhite8Bit Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal threshold As Integer) As Integer
    ''' <summary>
    ''' Paths go in as Byte arrays, not String, so no text conversion happens: the caller chooses
    ''' the encoding and must add any terminating zero byte itself.
    ''' </summary>
    Declare Function DelBackColor Lib "ImgProc.dll" (ByVal path() As Byte) As Integer
    Declare Function DelBackColor2 Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Declare Function jiupian5_sub Lib "ImgProc.dll" (ByVal frame As IntPtr, ByVal tmp() As Byte, ByVal ret() As Integer, ByVal w As Integer, ByVal h As Integer, ByVal stepping As Integer, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer, ByVal p4 As Integer) As Integer
    Declare Function ImageInsert Lib "ImgProc.dll" (ByVal src As IntPtr, ByVal dst() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal outW As Integer, ByVal outH As Integer) As Integer
    Declare Function CheckPaper Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Declare Function CompareBuf Lib "ImgProc.dll" (ByVal cur() As Byte, ByVal ref() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal xcValue As Integer, ByVal RangeValue As Integer) As Integer
    Declare Function CompareBuf2 Lib "ImgProc.dll" (ByVal src() As Byte, ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal xcValue As Integer, ByVal RangeValue As Integer) As Integer
    Declare Function get_average Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Declare Function biankuang Lib "ImgProc.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal average As Integer, ByVal difference As Integer, ByVal rec() As Integer) As Integer
    Declare Function QrCodeRead Lib "ImgProc.dll" (ByVal image() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal result() As Byte) As Integer
    Declare Function skRecogBarcodeImage Lib "ImgProc.dll" (ByVal frame As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal result() As Byte) As Integer
    Declare Function GetDirectionFromBMP Lib "ImgProc.dll" (ByVal bmp() As Byte) As Integer
    ''' <summary>
    ''' None of the three PDF calls takes a document handle, so the document being built is held
    ''' inside ImgProc.dll and is built by pdf_start, then one pdf_addPage per page, then pdf_end,
    ''' one document at a time.
    ''' </summary>
    Declare Function pdf_start Lib "ImgProc.dll" (ByVal path() As Byte) As Integer
    Declare Function pdf_addPage Lib "ImgProc.dll" (ByVal jpgPath() As Byte) As Integer
    Declare Function pdf_end Lib "ImgProc.dll" () As Integer

    ''' <summary>
    ''' LPStr converts each String through the system ANSI code page, so characters outside it do
    ''' not survive the call.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' GetTickCount counts milliseconds since Windows started as an unsigned 32-bit value; read
    ''' into an Integer it turns negative after 2^31 ms, about 24.8 days.
    ''' </summary>
    Declare Function GetTickCount Lib "kernel32" () As Integer
    ''' <summary>
    ''' SelectObject returns the object previously selected into hdc, which has to be selected back
    ''' before the replaced object is passed to DeleteObject, since GDI does not delete an object
    ''' still selected into a device context.
    ''' </summary>
    Declare Function SelectObject Lib "gdi32" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Integer
    Declare Function BitBlt Lib "gdi32" (ByVal hdcDest As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal hdcSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal rop As Integer) As Integer
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpOperation As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFile As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpParameters As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
#End Region

#Region "状态"
    Public mWaterMark As Mywatermark
    Dim ConfigTwo As configObject
    Dim mImgWidth(), mImgHeight(), sImgWidth(), sImgHeight() As Integer
    Dim pdfPathList As New List(Of String)
    Dim tifPathList As New List(Of String)
    ''' <summary>
    ''' The frame that smart shooting compares the next one with.
    ''' </summary>
    Dim vsBuf() As Byte

    '裁剪框，单位为图像像素的四分之一
    Dim RcDraw As Rectangle
    ''' <summary>
    ''' Corners of the crop box in RcDraw's units: the press point and the current point while a box
    ''' is drawn, so point2_rec can lie left of or above point1_rec.
    ''' </summary>
    Dim point1_rec, point2_rec As Point
    Dim top_rec, TopRight_rec, Right_rec, BottomRight_rec, Bottom_rec, BottomLeft_rec, Left_rec, TopLeft_rec As Rectangle
    ''' <summary>
    ''' What a drag changes in 处理鼠标移动: 1 to 8 are the handles clockwise from the top edge (1 top, 3
    ''' right, 5 bottom, 7 left), 9 moves the whole box, and any other value leaves RcDraw
    ''' unchanged.
    ''' </summary>
    Dim dragResize As Integer
    Dim isDragRcDraw As Boolean
    ''' <summary>
    ''' The previous pointer position in box units, so each move applies only the distance since the
    ''' last one.
    ''' </summary>
    Dim Drag_X, Drag_Y As Integer
    ''' <summary>
    ''' The crop box in image pixels: left, top, right, bottom.
    ''' </summary>
    Dim re(3) As Integer
    Dim myCursor As Cursor
    ''' <summary>
    ''' 处理鼠标移动 updates this on every move only while panning; when a new crop box is drawn it stays
    ''' put and serves as the box's fixed corner.
    ''' </summary>
    Dim 上次坐标 As Point
    Dim 左键按下 As Boolean
    Dim isCut As Boolean

    Dim oneBmp, twoBmp, threeBmp, fourBmp, backGroupBmp As Bitmap
    Dim bm, bm_All, bm_缓存, S_bm, secIMG As Bitmap
    Dim gr_All, grDest, grSrc As Graphics
    Dim hdcDest, hdcSrc, hBitmap, hOldObject As IntPtr

    Dim goflag As Boolean = True
    Dim goflag2 As Boolean = True
    Dim rora As Integer
    Public isPrintIdCardImage As Boolean
    Public startWiseShoot As Boolean
    ''' <summary>
    ''' These carry the names of CompareBuf's last two parameters and start at 10 and 80.
    ''' </summary>
    Public xcValue As Integer = 10
    Public RangeValue As Integer = 80
    Public 曝光最小值, 曝光最大值 As Integer
    ''' <summary>
    ''' Button默认 restores the brightness default, and unchecking CheckBox自动曝光 sends the exposure
    ''' default to the camera.
    ''' </summary>
    Dim 曝光默认值, 亮度默认值 As Integer
    Dim isOpenSecCam, isJoinTakePhoto, isSFZshoot As Boolean
    Dim OtherType_Capture, OtherType_AutoCut As Boolean
    Dim takePhotoCount, close_state, mergeDire As Integer
    Public shotCount As Integer
    Dim mergeCount As Integer = 2
    ''' <summary>
    ''' Selects the layout in PrintDocument1_PrintPage: 1 or 2 fit the image to the page, 3 prints
    ''' it at its physical size from its DPI, and any other value leaves the page blank.
    ''' </summary>
    Dim print_type As Integer = 3
    ''' <summary>
    ''' A one-shot flag that PrintDocument1_PrintPage clears, so the following print falls back to
    ''' the selected list items.
    ''' </summary>
    Dim isCopytoprint As Boolean
    Public multiPDFCombine As Boolean
    Public thePdfCount As Integer
    Public multiPDFpath As String
    ''' <summary>
    ''' False marks a rejected rename; ListView1_MouseMove restores the old label and sets this back
    ''' to True.
    ''' </summary>
    Dim CharIsNormal As Boolean = True
    Dim renameFolder, oldFileName, newFileName As String
    Dim mIndex As Integer
    Dim iscomboboxchang2, isComboboxchange1, isChangeMainCam, isChangePix As Boolean
    Dim pSelecteIndex, allCamCount As Integer
    Dim isExistCam As Boolean
    Dim wisecount As Integer
    Dim isljb As Boolean
    Dim isSteady2 As Boolean
    Dim SteadyCount2, FocuCount, CcFocuCount As Integer
    Dim isAutoFocusThrRun As Boolean
    Dim CursorX, CursorY, CurCount As Integer
    Dim ScanFormTop, ScanFormLeft, ScanFormWidth, ScanFormHeight As Integer
    Dim pIsDown As Boolean
    Dim Lx, Ly As Integer
#End Region

    ''' <summary>
    ''' A new 24-bit bitmap holding a copy of the w x h frame at ptr (rows stride bytes apart).
    ''' libgdiplus cannot use a 24-bit buffer in place, so the rows are copied in.
    ''' </summary>
    Private Function CopyBitmap24(ByVal w As Integer, ByVal h As Integer, ByVal stride As Integer, ByVal format As Imaging.PixelFormat, ByVal ptr As IntPtr) As Bitmap
        Dim bmp As New Bitmap(w, h, format)
        Dim data As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), Imaging.ImageLockMode.WriteOnly, format)
        ' Only w * 3 bytes per row are copied, so format must use three bytes per pixel and row
        ' padding is skipped on both sides: a w of 101 copies 303 bytes while the bitmap's stride
        ' is 304.
        Dim row(w * 3 - 1) As Byte
        For y As Integer = 0 To h - 1
            ' Marshal.Copy has no IntPtr-to-IntPtr overload, so each row passes through the
            ' managed array, and the two strides are applied separately because they may differ.
            Marshal.Copy(ptr + y * stride, row, 0, row.Length)
            Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, row.Length)
        Next
        ' UnlockBits commits the locked buffer to the bitmap; ptr is not kept, and the caller owns
        ' the returned bitmap.
        bmp.UnlockBits(data)
        Return bmp
    End Function

    Private Sub TakePhoto1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        拍照()
    End Sub

    Private Sub TakePhoto2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        副头拍照()
    End Sub

    ''' <summary>
    ''' Draws the crop box and its eight handles onto bm_缓存, the overlay 主头处理 draws in crop mode.
    ''' </summary>
    Private Sub CutBMP(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bm_缓存 Is Nothing Then Exit Sub
        Using gr As Graphics = Graphics.FromImage(bm_缓存)
            ' Clearing first makes each call show only the current box.
            gr.Clear(Color.Transparent)
            ' Min and Abs let a box drawn up or leftward render: point1_rec (50, 40) and
            ' point2_rec (20, 10) give RcDraw a width of -30 and a drawn square at (20, 10) of
            ' side 30.
            gr.DrawRectangle(Pens.Red, Math.Min(point1_rec.X, point2_rec.X), Math.Min(point1_rec.Y, point2_rec.Y), Math.Abs(RcDraw.Width), Math.Abs(RcDraw.Height))
            For Each handle As Rectangle In New Rectangle() {top_rec, TopRight_rec, Right_rec, BottomRight_rec, Bottom_rec, BottomLeft_rec, Left_rec, TopLeft_rec}
                gr.FillRectangle(Brushes.Red, handle)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Left button held: outside crop mode the picture is panned; in crop mode the box is moved,
    ''' resized by the handle dragResize names, or drawn anew from the press point.
    ''' </summary>
    Private Sub 处理鼠标移动(ByVal e As System.Windows.Forms.MouseEventArgs)
        If isCut = False Then
            Dim dx As Integer = e.X - 上次坐标.X
            Dim dy As Integer = e.Y - 上次坐标.Y
            ' The start moves against the pointer. When it is non-negative the move is scaled by
            ' 100 / 放大倍数, so at 200 a 10-pixel drag right lowers 图片起始X by 5; a negative start
            ' takes the raw delta.
            If 图片起始X < 0 Then 图片起始X = 图片起始X - dx Else 图片起始X = 图片起始X - dx * 100 / 放大倍数
            If 图片起始Y < 0 Then 图片起始Y = 图片起始Y - dy Else 图片起始Y = 图片起始Y - dy * 100 / 放大倍数
            上次坐标 = e.Location
            Exit Sub
        End If
        Dim x, y As Int32
        x = e.X
        y = e.Y
        坐标变换(x, y, RoateCount)
        ' The / is floating division, rounded half to even on storing, so 10 gives 2 and 14 gives
        ' 4; one box unit is four transformed pixels.
        x = x / 4
        y = y / 4
        If isDragRcDraw Then
            Dim moveX As Integer = x - Drag_X
            Dim moveY As Integer = y - Drag_Y
            ' Left-side handles move X and shrink Width by the same amount, keeping the right edge
            ' fixed; top-side handles do the same with Y and Height.
            If dragResize = 9 Or dragResize = 6 Or dragResize = 7 Or dragResize = 8 Then RcDraw.X += moveX
            If dragResize = 9 Or dragResize = 1 Or dragResize = 2 Or dragResize = 8 Then RcDraw.Y += moveY
            If dragResize = 2 Or dragResize = 3 Or dragResize = 4 Then RcDraw.Width += moveX
            If dragResize = 6 Or dragResize = 7 Or dragResize = 8 Then RcDraw.Width -= moveX
            If dragResize = 4 Or dragResize = 5 Or dragResize = 6 Then RcDraw.Height += moveY
            If dragResize = 1 Or dragResize = 2 Or dragResize = 8 Then RcDraw.Height -= moveY
            Drag_X = x
            Drag_Y = y
            ' Both corners are rebuilt from RcDraw. A handle pulled past the opposite edge leaves
            ' a negative width or height, which CutBMP still draws through Min and Abs.
            point1_rec = RcDraw.Location
            point2_rec = New Point(RcDraw.Right, RcDraw.Bottom)
            ' Side handles are centred on their edge and corner handles sit just outside the
            ' corner: for RcDraw (100, 50, 40, 20), top_rec is at (118, 46), TopLeft_rec at (96,
            ' 46) and BottomRight_rec at (140, 70).
            top_rec = New Rectangle(RcDraw.X + RcDraw.Width \ 2 - 2, RcDraw.Y - 4, 4, 4)
            TopRight_rec = New Rectangle(RcDraw.Right, RcDraw.Y - 4, 4, 4)
            Right_rec = New Rectangle(RcDraw.Right, RcDraw.Y + RcDraw.Height \ 2 - 2, 4, 4)
            BottomRight_rec = New Rectangle(RcDraw.Right, RcDraw.Bottom, 4, 4)
            Bottom_rec = New Rectangle(RcDraw.X + RcDraw.Width \ 2 - 2, RcDraw.Bottom, 4, 4)
            BottomLeft_rec = New Rectangle(RcDraw.X - 4, RcDraw.Bottom, 4, 4)
            Left_rec = New Rectangle(RcDraw.X - 4, RcDraw.Y + RcDraw.Height \ 2 - 2, 4, 4)
            TopLeft_rec = New Rectangle(RcDraw.X - 4, RcDraw.Y - 4, 4, 4)
        Else
            Dim x1 As Int32 = 上次坐标.X
            Dim y1 As Int32 = 上次坐标.Y
            坐标变换(x1, y1, RoateCount)
            ' The press point gets the same transform and rounding as the current point, so both
            ' corners share one coordinate space.
            point1_rec = New Point(x1 / 4, y1 / 4)
            point2_rec = New Point(x, y)
            RcDraw = New Rectangle(point1_rec.X, point1_rec.Y, point2_rec.X - point1_rec.X, point2_rec.Y - point1_rec.Y)
        End If
        ' Multiplying back by 4 puts every crop edge on a multiple of four pixels. The corners are
        ' not reordered, so re(0) exceeds re(2), or re(1) exceeds re(3), when the box was drawn
        ' leftward or upward.
        re(0) = point1_rec.X * 4
        re(1) = point1_rec.Y * 4
        re(2) = point2_rec.X * 4
        re(3) = point2_rec.Y * 4
        CutBMP(Nothing, Nothing)
    End Sub
End Class

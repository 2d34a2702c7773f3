' Holds the Scan form's capture-mode buttons, option switches, secondary camera frame handling,
' smart continuous shooting, PDF encryption, image loading and shared data structures. The mode
' buttons pick mCaptureType and set OtherType_AutoCut and OtherType_Capture, which request one
' cropped capture. Option controls mostly copy their state into Config and take effect there. The
' secondary camera handler copies each frame into S_bm and paints it into Panel10. On request it
' also builds secIMG, or starts SecCamTakePhoto on its own thread. A separate module opens the
' Windows file Properties dialog.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports org.pdfbox
Imports org.pdfbox.pdmodel
Imports org.pdfbox.pdmodel.encryption

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "用矩阵法对图片进行旋转变换的方法，通过对坐标点的计算可以对图片进行任意角度的旋转，mobjPicFrame.Location为相对移动后的左上角坐标，width,height保存了图片的高宽"
#Region "坐标变换，和矩阵变换，将原始图像的坐标点送入，经矩阵变换后获得变换后的坐标，"
    ' 坐标变换，x、y 传入变换前的坐标，返回变换后的坐标
    ' 方向为 0 时进行变换
    Private Sub 坐标变换2(ByRef x As Integer, ByRef y As Integer, ByVal 方向 As Integer)
        ' Only direction 0 changes the point: x and y are scaled by 放大倍数 percent, then shifted by
        ' an offset from 图片起始X/Y. Example: 放大倍数=200, 图片起始X=10, x=5 gives lx=-20, x0=10, so x
        ' becomes -10. The Integer assignments round the division, so with 放大倍数=150 and x=5, the
        ' 7.5 becomes 8.
        If 方向 = 0 Then ' 逆时针90
            Dim lx As Integer '左上角坐标的位移
            Dim ly As Integer

            ' A negative start is used as it is, with its sign flipped, and is not scaled. A start
            ' of zero or more is scaled by the zoom before it is negated.
            If 图片起始X < 0 Then
                lx = -图片起始X
            Else
                lx = -图片起始X * 放大倍数 / 100 '正值显示时放大的
            End If

            If 图片起始Y < 0 Then
                ly = -图片起始Y
            Else
                ly = -图片起始Y * 放大倍数 / 100
            End If
            Dim x0 As Integer = x * 放大倍数 / 100 '点在（0,0）矩下的坐标X
            Dim y0 As Integer = y * 放大倍数 / 100
            Dim x1 As Integer = lx + x0
            Dim y1 As Integer = ly + y0
            x = x1
            y = y1
        End If
    End Sub
#End Region
#End Region

#Region "副头显示处理"
    ''' <summary>
    ''' goflag2 is False for the whole body and True at the end, so other code can tell that a frame
    ''' is being handled. While Timer3切换 runs, nothing is copied or drawn, but the flag still
    ''' toggles.
    ''' </summary>
    Private Sub 副头处理(ByVal imgptr As IntPtr, ByVal size As Integer)
        goflag2 = False
        If Timer3切换.Enabled = False Then
            If imgptr <> Nothing Then
                ' The bitmap is a copy of the camera memory. The stride assumes rows of width*3
                ' bytes with no padding.
                If S_bm IsNot Nothing Then S_bm.Dispose()
                S_bm = CopyBitmap24(mySecCam.width, mySecCam.height, mySecCam.width * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                ' isJoinTakePhoto is a one-shot request. The next frame becomes secIMG in the
                ' format chosen in ComboBox颜色格式: index 1 is 8-bit gray, index 2 is black and
                ' white, and any other index is a 24-bit copy. The flag is then cleared.
                If isJoinTakePhoto Then
                    getbuf(secBuf, imgptr, mySecCam.width, mySecCam.height)
                    If ComboBox颜色格式.SelectedIndex = 1 Then
                        toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                        ' For 8bpp indexed data the stride equals the width, one byte per pixel.
                        ' GetPalette supplies the colors the index bytes map to.
                        secIMG = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, Imaging.PixelFormat.Format8bppIndexed, getptr(secBuf))
                        secIMG.Palette = GetPalette()

                    ElseIf ComboBox颜色格式.SelectedIndex = 2 Then
                        toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                        ' Otsu's threshold is taken over the whole frame, the rectangle
                        ' (0,0)-(width,height). toBlackWhite8Bit then splits the pixels at that
                        ' threshold t.
                        Dim t As Integer = otsu(secBuf, mySecCam.width, mySecCam.height, 0, 0, mySecCam.width, mySecCam.height)
                        toBlackWhite8Bit(secBuf, mySecCam.width, mySecCam.height, t)
                        secIMG = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, Imaging.PixelFormat.Format8bppIndexed, getptr(secBuf))
                        secIMG.Palette = GetPalette()
                    Else
                        Dim graphim As Graphics
                        ' Drawing into a new Bitmap gives secIMG its own pixels. This matters
                        ' because S_bm is disposed and replaced on the next frame.
                        secIMG = New Bitmap(S_bm.Width, S_bm.Height)
                        graphim = Graphics.FromImage(secIMG)
                        graphim.DrawImage(S_bm, 0, 0)
                        graphim.Dispose()
                    End If

                    isJoinTakePhoto = False
                End If
                ' This one-shot request copies the frame to secIMG and the raw pixels to secBuf,
                ' then hands the saving to SecCamTakePhoto on a new thread. This handler does not
                ' wait for that thread.
                If isGetSecBmp Then
                    Dim graphim As Graphics
                    secIMG = New Bitmap(S_bm.Width, S_bm.Height)
                    graphim = Graphics.FromImage(secIMG)
                    graphim.DrawImage(S_bm, 0, 0)
                    graphim.Dispose()
                    isGetSecBmp = False
                    getbuf(secBuf, imgptr, mySecCam.width, mySecCam.height)

                    Dim mythread As New System.Threading.Thread(AddressOf SecCamTakePhoto)
                    mythread.Start()
                End If
            End If

            ' Every handled frame is drawn stretched to Panel10's current size, whatever the
            ' camera resolution.
            Using panelGraphics As Graphics = Panel10.CreateGraphics
                panelGraphics.DrawImage(S_bm, 0, 0, Panel10.Width, Panel10.Height)
            End Using

        End If
        goflag2 = True


    End Sub
#End Region
#Region "连拍功能实现"

    Private Sub Button连拍_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button连拍.Click
        ' Starts smart continuous shooting. If the custom naming check fails, it stops before
        ' anything is shown or disabled.
        mCaptureType = CaptureType.pWiseCapture
        If CheckNameRule() = False Then
            MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            Exit Sub
        End If
        WiseShoot.Show()

        isWiseShoot = True
        ' ReDim takes an upper bound, so vsBuf gets width*height*3+1 bytes. For example, 1920×1080
        ' gives 6,220,801. CompareBuf compares the live frame against this buffer.
        ReDim vsBuf(ImgWidth * ImgHeight * 3)
        control_disable()
    End Sub
#End Region
#Region "智能连拍，根据拍摄参数，自动进行摄像头对软件连续的触发拍摄操作"
    Private Sub Timer智能连拍_Tick(sender As System.Object, e As System.EventArgs) Handles Timer智能连拍.Tick
        ' The timer is stopped on entry and restarted at the end. Ticks therefore never overlap,
        ' even during the 200 ms sleep.
        Timer智能连拍.Enabled = False
        ' Detection runs only while startWiseShoot is False and WiseShoot is not paused. This tick
        ' always sets it True, so the check runs once until it is cleared again.
        If startWiseShoot = False And Not WiseShoot.isStop Then
            Dim len As Integer
            Dim avecolor As Integer
            Dim rec(4) As Integer
            ' The length returned by biankuang is discarded. Only the box in rec counts: detection
            ' goes on only when rec(0)<rec(1) and rec(2)<rec(3), that is, a non-empty box was
            ' found around the average color.
            avecolor = get_average(mainBuf, 图片宽度, 图片高度)
            len = biankuang(mainBuf, 图片宽度, 图片高度, avecolor, 30, rec)
            If rec(0) >= rec(1) Or rec(2) >= rec(3) Then
                len = -1
            Else
                len = 1
            End If
            If len > 0 Then
                Dim xiangsidu As Double
                ' A negative comparison result clears isljb, which arms the next capture. Each
                ' non-negative result adds to wisecount, and the 11th one fires a capture. isljb
                ' stops the same page from being captured again until a negative result clears it.
                xiangsidu = CompareBuf(mainBuf, vsBuf, 图片宽度, 图片高度, xcValue, RangeValue)
                If xiangsidu < 0 Then
                    WiseShoot.Label3.Text = "检测中..."
                    isljb = False
                Else
                    wisecount += 1
                    If wisecount > 10 Then
                        If isljb = False Then
                            ' These are the same two flags the mode buttons set, so the capture
                            ' runs in whatever mCaptureType is current.
                            OtherType_AutoCut = True
                            OtherType_Capture = True
                            WiseShoot.count += 1
                            WiseShoot.Label2.Text = CStr(WiseShoot.count)
                            WiseShoot.Label3.Text = "拍照完成，请换纸"
                            System.Threading.Thread.Sleep(200)
                            isljb = True
                        End If
                        wisecount = 0
                    End If
                End If
            End If
        End If
        startWiseShoot = True
        Timer智能连拍.Enabled = True
    End Sub
#End Region
#Region "双摄像头时，副头显示1280×720分辨率，AVI有方向箭头"

    ''' <summary>
    ''' Locks the main camera, format, watermark and capture controls during continuous shooting.
    ''' Nothing in this code re-enables them.
    ''' </summary>
    Sub control_disable()
        ComboBox主摄像头.Enabled = False
        ComboBox主头分辨率.Enabled = False
        ComboBox文件类型.Enabled = False
        ComboBox颜色格式.Enabled = False
        Button主图像设置.Enabled = False
        CheckBox打水印.Enabled = False
        Button配水印.Enabled = False
        Button定时连拍.Enabled = False
        Button主头拍照.Enabled = False
        Button连拍.Enabled = False
        Button浏览.Enabled = False
        Button默认.Enabled = False

    End Sub
    ''' <summary>
    ''' CheckedChanged fires for both the button being unchecked and the one being checked. Each
    ''' radio handler therefore acts only when its own button is checked.
    ''' </summary>
    Private Sub RadioButton单图_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton单图.CheckedChanged
        If RadioButton单图.Checked Then
            Config.是否多图裁剪 = False
        End If
    End Sub
    Private Sub RadioButton多图_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton多图.CheckedChanged
        If RadioButton多图.Checked Then
            Config.是否多图裁剪 = True
        End If
    End Sub
    Private Sub RadioButton缩放_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton缩放.CheckedChanged
        If RadioButton缩放.Checked Then
            ' 2 selects scaled printing; 1:1 uses 3. The value is kept both in print_type and in
            ' Config.PrintType.
            print_type = 2
            Config.PrintType = print_type
        End If

    End Sub

    Private Sub RadioButton1比1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1比1.CheckedChanged
        If RadioButton1比1.Checked Then
            print_type = 3
            Config.PrintType = print_type
        End If
    End Sub
#End Region
#Region "以复印件方式打印"
    Private Sub Button打印_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button打印.Click

        ' Asks for one auto-cut capture in copy-image mode. isCopy and isCopytoprint are set here
        ' and not cleared in this code.
        mCaptureType = CaptureType.pCopyImage
        OtherType_AutoCut = True
        OtherType_Capture = True
        isCopy = True

        isCopytoprint = True
    End Sub
    Sub CopyToPrint(ByVal imgpath As String)
        ' The path only becomes the print job's name. PrintDocument1.Print raises the document's
        ' page events, and those do the drawing.
        PrintDocument1.DocumentName = imgpath
        PrintDialog1.Document = PrintDocument1
        PrintDocument1.PrintController = New StandardPrintController '  打印不显示打印进度窗
        PrintDocument1.Print()
    End Sub
#End Region
    '自定义拍照文件名时，判断名字中是否包含不合法的字符
    Function FindChar(ByVal str As String) As Boolean
        ' Returns True if any of the listed characters appears anywhere in str. An empty string
        ' returns False. A Nothing string throws on the first IndexOf.
        Dim bFounded As Boolean
        bFounded = False
        '名字中不能包含这些字符：\/:*?"<>|!&
        If str.IndexOf("\") >= 0 Or str.IndexOf("/") >= 0 Or str.IndexOf(":") >= 0 Or str.IndexOf("*") >= 0 Or str.IndexOf("?") >= 0 Or str.IndexOf("""") >= 0 _
        Or str.IndexOf("<") >= 0 Or str.IndexOf(">") >= 0 Or str.IndexOf("|") >= 0 Or str.IndexOf("!") >= 0 Or str.IndexOf("&") >= 0 Then
            bFounded = True
        End If
        Return bFounded
    End Function
    Private Sub CheckBoxDelBackCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDelBackCol.CheckedChanged
        If CheckBoxDelBackCol.Checked = True Then
            ' The QR, direction, PDF encryption and sound switches store 1 or 0 as integers, but
            ' this switch stores a Boolean.
            Config.isDelBackCol = True
        Else
            Config.isDelBackCol = False
        End If
    End Sub
    Private Sub CheckBoxQR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxQR.CheckedChanged
        If CheckBoxQR.Checked = True Then
            Config.isQrCheck = 1
        Else
            Config.isQrCheck = 0
        End If
    End Sub
    Private Sub CheckBoxDir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDir.CheckedChanged
        If CheckBoxDir.Checked = True Then
            Config.isCheckDir = 1
        Else
            Config.isCheckDir = 0
        End If
    End Sub
    Sub PdfEncrypt(ByVal path As String)
        ' Encryption runs only when the option is on and neither the WiseShoot nor the TimingShot
        ' window is visible, so those capture runs never open a password prompt. ShowDialog is
        ' modal, so PasswordStr is read only after the dialog closes.
        If Config.PdfEncrypt = 1 AndAlso (WiseShoot.Visible = False And TimingShot.Visible = False) Then
            InputPassword.ShowDialog()

            ' The file is loaded, marked as not printable, encrypted and saved back over the same
            ' path.
            Dim document As PDDocument = PDDocument.load(path)
            Dim documentencryption As PDStandardEncryption = New PDStandardEncryption
            documentencryption.setCanPrint(False)
            document.setEncryptionDictionary(documentencryption)
            ' The first argument is the owner password, new and random for each file so that no
            ' one can lift the restrictions, and the second is the user password typed in the dialog.
            document.encrypt(Guid.NewGuid().ToString("N"), InputPassword.PasswordStr)
            document.save(path)
            document.close()


        End If
    End Sub
    Private Sub CheckBoxPDF加密_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPDF加密.CheckedChanged
        If CheckBoxPDF加密.Checked = True Then
            Config.PdfEncrypt = 1
        Else
            Config.PdfEncrypt = 0
        End If
    End Sub
    Private Sub CheckBoxSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSound.CheckedChanged
        If CheckBoxSound.Checked = True Then
            Config.addSound = 1
        Else
            Config.addSound = 0
        End If
    End Sub
    Private Sub ButtonLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoad.Click
        Dim file As FileStream
        Dim OriginalImage As Image
        Dim extention As String
        Dim thumbnailImage As Bitmap
        Dim Files() As String
        Dim FileName() As String

        OpenFileDialog1.FileName = ""
        ' The *.* filter still lets any file be picked, but only jpg, bmp, png, tif, tiff and gif
        ' are loaded. The dot is stripped and the case is lowered first, so "Photo.JPG" yields
        ' "jpg".
        OpenFileDialog1.Filter = "所有图片(*.*)|*.*|bmp(*.bmp)|*.bmp|jpg(*.jpg)|*.jpg|png(*.png)|*.png|tif(*.tif)|*.tif|gif(*.gif)|*.gif"
        OpenFileDialog1.Multiselect = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            If OpenFileDialog1.FileName <> "" Then
                Files = OpenFileDialog1.FileNames
                FileName = OpenFileDialog1.SafeFileNames
                Dim i As Integer
                For i = 0 To Files.Length - 1
                    extention = IO.Path.GetExtension(Files(i)).TrimStart("."c)
                    extention = extention.ToLower()
                    If extention = "jpg" Or extention = "bmp" Or extention = "png" Or extention = "tif" _
                        Or extention = "tiff" Or extention = "gif" Then
                        file = New FileStream(Files(i), FileMode.Open, FileAccess.Read)
                        ' The stream is closed once the thumbnail exists, or the file fails to
                        ' decode, so the original file is not left open.
                        Try
                            OriginalImage = Image.FromStream(file, False)
                            thumbnailImage = GenThumbnail(OriginalImage)
                            OriginalImage.Dispose()
                        Finally
                            file.Close()
                        End Try
                        ImageList1.Images.Add(thumbnailImage)
                        ' The image index given is the item count before adding, which matches the
                        ' thumbnail just added only while ImageList1 and ListView1 grow in step.
                        ' The item shows the short name, and its Name keeps the full path.
                        ListView1.Items.Add(FileName(i), ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = Files(i)
                    End If
                Next
            End If
        End If

    End Sub
    Private Sub ToolStripButtonFocus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFocus.Click
        ' Manual focus is sent only when the main camera is open.
        If isOpenMainCam = True Then
            ManualFocusB()
        End If
    End Sub
    Private Sub RadioButtonA4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonA4.CheckedChanged
        If RadioButtonA4.Checked = True Then
            ' A4 stores 0 and A3 stores 1. Either one then recalculates the DPI for the main
            ' camera's current resolution.
            Config.A3orA4 = 0
            CalculateDPI(myMainCam.id, ImgWidth, ImgHeight)
        End If
    End Sub

    Private Sub RadioButtonA3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonA3.CheckedChanged
        If RadioButtonA3.Checked = True Then
            Config.A3orA4 = 1
            CalculateDPI(myMainCam.id, ImgWidth, ImgHeight)
        End If
    End Sub
    Private Sub Bt_Document_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Document.Click
        mCaptureType = CaptureType.pDocument
        OtherType_AutoCut = True
        OtherType_Capture = True
    End Sub
    Private Sub Bt_SinglePDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_SinglePDF.Click
        mCaptureType = CaptureType.pSinglePDF
        OtherType_AutoCut = True
        OtherType_Capture = True

    End Sub

    Private Sub Bt_MultiPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_MultiPDF.Click
        mCaptureType = CaptureType.pMultiPDF
        OtherType_AutoCut = True
        OtherType_Capture = True
        ' Multi-page PDF also sets multiPDFCombine and shows MultiPDFDlg next to Panel11, always
        ' on top. It is placed only when hidden, so a visible dialog is not moved again.
        multiPDFCombine = True
        If MultiPDFDlg.Visible = False Then
            MultiPDFDlg.Visible = True
            MultiPDFDlg.Top = Me.Top + Panel11.Top + 30
            MultiPDFDlg.Left = Me.Left + 80
            MultiPDFDlg.TopMost = True
        End If
    End Sub

    Private Sub Bt_IDCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_IDCard.Click
        mCaptureType = CaptureType.pIdCard
        OtherType_AutoCut = True
        OtherType_Capture = True
        ' The ID card dialog is shown and placed the same way. Its checkbox controls
        ' isPrintIdCardImage.
        If IdCardDlg.Visible = False Then
            IdCardDlg.Visible = True
            IdCardDlg.Top = Me.Top + Panel11.Top + 25
            IdCardDlg.Left = Me.Left + Panel11.Left - 45
            IdCardDlg.TopMost = True
        End If
    End Sub
    Private Sub Bt_BarCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_BarCode.Click

        ' Barcode recognition uses the same capture request as the other modes.
        mCaptureType = CaptureType.pBarcodeRecognite
        OtherType_AutoCut = True
        OtherType_Capture = True
    End Sub

    ''' <summary>
    ''' Callback signature for camera frames: a pixel pointer plus width and height.
    ''' </summary>
    Public Delegate Sub CamCallFunc(ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
    Public Delegate Sub DelegateHandler()
    Public Delegate Sub DelegateHandler2()

    ''' <summary>
    ''' Flat record of option values. Several field names match the Config members set by the
    ''' handlers above, and its on/off options are stored as either Boolean or 1/0 integers.
    ''' </summary>
    Public Structure configObject
        Public 文件格式Index As Integer
        Public 颜色格式Index As Integer

        Public 图像序号 As Integer

        Public 水印内容 As String
        Public 字体Index As Integer
        Public fontsize As Integer
        Public alpa As Integer
        Public 水印颜色选择Index As Integer
        Public 水印偏移X As Integer
        Public 水印偏移Y As Integer
        Public 是否添加时间 As Boolean

        Public secCamTop As Integer
        Public secCamLeft As Integer
        Public 亮度值 As Integer
        Public 曝光值 As Integer
        Public 是否自动曝光 As Boolean

        Public 命名方式 As Byte
        Public 命名规则 As String
        Public 命名后缀 As String

        Public 是否纠偏 As Boolean
        Public 图像质量 As Integer

        Public 是否多图裁剪 As Boolean

        Public isDelBackCol As Boolean
        Public ResolutionStr As String
        Public RotateDir As Integer
        Public isQrCheck As Integer
        Public PrintType As Integer
        Public isAddMark As Integer
        Public isCheckDir As Integer
        Public PdfEncrypt As Integer
        Public addSound As Integer
        Public A3orA4 As Integer
    End Structure
    ''' <summary>
    ''' Watermark settings. It carries both the chosen Color and its list index.
    ''' </summary>
    Public Structure Mywatermark
        Public 水印内容 As String
        Public 字体Index As Integer
        Public color As Color
        Public colorIndex As Integer
        Public offsetX As Integer
        Public offsetY As Integer
        Public isAddTime As Boolean
        Public fontsize As Integer
        Public alpa As Integer
    End Structure
    ''' <summary>
    ''' Main camera state: current, maximum and minimum resolution, mode, and image adjustment
    ''' values.
    ''' </summary>
    Public Structure mainCam
        Public width As Integer
        Public height As Integer
        Public maxWidth As Integer
        Public maxHeight As Integer
        Public minWidth As Integer
        Public minHeight As Integer
        Public id As Integer
        Public videoMode As Integer
        Public supportMode As Integer
        Public isJiuPian As Boolean
        Public isWaterMark As Boolean
        Public 亮度 As Integer
        Public 对比度 As Integer
        Public 曝光 As Integer
        Public 自动曝光 As Integer
    End Structure

    ''' <summary>
    ''' Secondary camera state. The frame handler reads width and height from it to size each copy.
    ''' </summary>
    Public Structure secondCam
        Public videoMode As Integer
        Public supportMode As Integer
        Public width As Integer
        Public height As Integer
        Public id As Integer
    End Structure

End Class


''' <summary>
''' Opens the Windows Properties dialog for a file through the shell's "properties" verb.
''' </summary>
Module FilePropertie
    Private Declare Function ShellExecuteEx Lib "shell32.dll" (ByRef lpShellInfo As SHELLEXECUTEINFO) As Integer

    Private Const SW_HIDE = 0
    Private Const SW_SHOWMINNOACTIVE = 7
    Private Const SEE_MASK_FLAG_NO_UI = &H400
    Private Const SEE_MASK_INVOKEIDLIST = 12

    Private Const SEE_MASK_NOCLOSEPROCESS = &H40

    Structure SHELLEXECUTEINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim hwnd As IntPtr
        Dim lpVerb As String
        Dim lpFile As String
        Dim lpParameters As String
        Dim lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As IntPtr
        Dim lpIDList As IntPtr
        Dim lpClass As String
        Dim hkeyClass As IntPtr
        Dim dwHotKey As Integer
        Dim hIcon As IntPtr
        Dim hProcess As IntPtr
    End Structure
    Public isOpen As Boolean = False

    Public Sub ShowPropertie(ByVal hwnd As IntPtr, ByVal file As String)
        Dim info As New SHELLEXECUTEINFO
        ' ShellExecuteEx needs cbSize to equal the marshalled size of the structure.
        info.cbSize = Marshal.SizeOf(info)
        ' INVOKEIDLIST lets the shell run the properties verb. FLAG_NO_UI suppresses shell error
        ' dialogs. The return value is ignored, so a failure passes silently.
        info.fMask = SEE_MASK_NOCLOSEPROCESS Or SEE_MASK_INVOKEIDLIST Or SEE_MASK_FLAG_NO_UI
        info.hwnd = hwnd
        info.lpVerb = "properties"
        info.lpFile = file
        info.nShow = SW_HIDE
        ShellExecuteEx(info)
    End Sub
End Module

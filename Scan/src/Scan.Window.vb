' Runs the main scanning window: it exports selected list images to PDF or multi-page TIFF, finds
' and opens the main camera, loads its brightness and exposure, previews in fullscreen, and shuts
' down in stages. On load, ConfigInit fills Config and the naming controls are set from it.
' Timer_CheckDev then polls the camera count and calls CheckPix_OpenMainCam, which opens the
' camera and runs Get_Set_Ctr while isOpenMainCam is still False. Most preview and zoom handlers
' check isOpenMainCam and JoinInMainCam before acting. Closing is cancelled once so TimerClose can
' release the cameras a tick apart, and FormClosed then saves Config through SaveConfig.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    Private Sub ButtonPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPDF.Click

        ' Builds pdfPathList from the selection and hands it to the PDF exporter; with no usable
        ' image it shows a message instead.
        Dim Myitem As ListViewItem
        Dim ext As String = ""

        pdfPathList.Clear()
        For Each Myitem In ListView1.SelectedItems
            ' The type is taken from the extension of the item text, so "a.tiff" and "a.jpeg" count.
            ext = IO.Path.GetExtension(Myitem.Text).TrimStart("."c)
            ext = ext.ToLower
            If ext = "bmp" Or ext = "jpg" Or ext = "jpeg" Or ext = "png" Or ext = "tif" Or ext = "tiff" Then
                ' The item's Name, not its Text, is what goes into the list, so Name is expected
                ' to hold the full file path.
                pdfPathList.Add(Myitem.Name)
            End If

        Next
        If pdfPathList.Count > 0 Then
            导出多页PDF函数(pdfPathList)
        Else
            MsgBox("没有选择图片")
        End If

        ' The selection is cleared whether or not anything was exported.
        ListView1.SelectedItems.Clear()

    End Sub

    ''' <summary>
    ''' Same selection filtering as the PDF button, except gif is also accepted, then writes one
    ''' TIFF into the save folder and opens it.
    ''' </summary>
    Private Sub ButtonTIF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTIF.Click

        Dim Myitem As ListViewItem
        Dim path As String = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar
        tifPathList.Clear()

        Dim ext As String = ""
        For Each Myitem In ListView1.SelectedItems
            ext = IO.Path.GetExtension(Myitem.Text).TrimStart("."c)
            ext = ext.ToLower
            If ext = "bmp" Or ext = "jpg" Or ext = "jpeg" Or ext = "png" Or ext = "tif" Or ext = "tiff" Or ext = "gif" Then
                tifPathList.Add(Myitem.Name)
            End If
        Next

        If tifPathList.Count > 0 Then
            ' The file name is a 14-digit local timestamp (year down to seconds), so the output is
            ' "<folder>/<timestamp>.tiff" and each export in a new second gets a new file.
            Dim downFileName As String = Format(Now(), "yyyyMMddHHmmss")
            path = path & downFileName & ".tiff"
            If SaveMultipage(tifPathList, path) Then
                ' The file is opened with the shell's default handler, with a null verb, only when
                ' SaveMultipage reports success.
                ShellExecute(0, Nothing, path, Nothing, Nothing, 4)
            Else
                MsgBox("导出TIF失败")
            End If
        Else
            MsgBox("没有选择图片")
        End If
        ListView1.SelectedItems.Clear()
    End Sub

    '合并多页tif图像
    Function SaveMultipage(ByVal pathList As List(Of String), ByVal location As String) As Boolean
        Dim frameNumber As Integer = 0
        ' Any exception, including an unreadable image, ends in Return False; the caller reports it.
        Try
            Dim tiffCodecInfo As ImageCodecInfo = getCodecForTiff()
            ' A single image is saved as a plain LZW TIFF, with no multi-frame flag.
            If pathList.Count = 1 Then
                ' 32-bit copies: libgdiplus cannot write an 8-bit indexed TIFF.
                Using srcImg As Image = Image.FromFile(pathList(0)), tmpImg As Bitmap = New Bitmap(srcImg)
                    Dim myEncoderParameters As New EncoderParameters(1)
                    myEncoderParameters.Param(0) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionLZW)
                    tmpImg.Save(location, tiffCodecInfo, myEncoderParameters)
                End Using
            ElseIf pathList.Count > 1 Then
                ' Param(0) marks the first Save as the start of a multi-frame file; later pages
                ' are appended with SaveAdd on the same img1 object.
                Dim myEncoderParameters As New EncoderParameters(2)
                myEncoderParameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.MultiFrame)
                myEncoderParameters.Param(1) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionLZW)

                ' img1 must stay alive until the Flush below, because every SaveAdd and the final
                ' flush go through it; srcImg also keeps its file open until then.
                Using srcImg As Image = Image.FromFile(pathList(0)), img1 As Bitmap = New Bitmap(srcImg)

                img1.Save(location, tiffCodecInfo, myEncoderParameters)

                ' Pages 2 to N are loaded one at a time and disposed right after they are
                ' appended, so only the first page and the current page are held in memory.
                For frameNumber = 1 To pathList.Count - 1 Step 1
                    myEncoderParameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.MultiFrame)
                    myEncoderParameters.Param(1) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.FrameDimensionPage)
                    Using nextpage As Bitmap = Image.FromFile(pathList(frameNumber))
                        img1.SaveAdd(nextpage, myEncoderParameters)
                    End Using
                Next
                ' The Flush call closes the multi-frame file; without it the page list in the TIFF
                ' is not finished.
                myEncoderParameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.Flush)
                img1.SaveAdd(myEncoderParameters)
                End Using
            End If
            Return True
        Catch ex As Exception
        End Try

        Return False

    End Function
    'TIFF编码图像格式
    Function getCodecForTiff() As ImageCodecInfo

        Dim codecInfo As ImageCodecInfo
        Dim encoders As ImageCodecInfo()
        encoders = ImageCodecInfo.GetImageEncoders()

        ' Find the TIFF codec
        getCodecForTiff = Nothing
        For Each codecInfo In encoders
            If codecInfo.MimeType = "image/tiff" Then
                getCodecForTiff = codecInfo
            End If
        Next

    End Function

    ''' <summary>
    ''' Each tick moves the shutdown one step further, so the two cameras are closed on separate
    ''' ticks before the form closes for real.
    ''' </summary>
    Private Sub TimerClose_Tick(sender As System.Object, e As System.EventArgs) Handles TimerClose.Tick
        ' When a tick brings close_state to 2 the main camera is closed, at 3 the secondary
        ' camera, and at 4 the application exits. Any other value does nothing.
        close_state = close_state + 1

        '第二步，关闭主摄像头
        If close_state = 2 Then
            If isOpenMainCam Then
                Try
                    ' Errors from closing a camera are swallowed, so the shutdown sequence still
                    ' reaches its last step.
                    CloseCamera()
                Catch ex As Exception
                End Try
            End If
        End If

        '第三步，关闭副摄像头
        If close_state = 3 Then
            If isOpenSecCam Then
                Try
                    CloseCamera2()
                Catch ex As Exception
                End Try
            End If
        End If

        '第四步，关闭程序
        If close_state = 4 Then
            ' This second Close is not cancelled, because Scan_FormClosing cancels only while
            ' TimerClose is disabled, and the timer is running by now.
            Close()
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' The first close request is cancelled and TimerClose is started; the real close comes later
    ''' from TimerClose_Tick.
    ''' </summary>
    Private Sub Scan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

        '关闭时，判断是否存在身份证识别，有生成文件则先删除，否则识别工具出问题
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "SFZ_out.jpg") Then
            System.IO.File.Delete(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "SFZ_out.jpg")
        End If

        '关闭一键自动拍摄
        If isAutoFocusThrRun Then
            ' Clearing this flag is how the auto-shoot loop is told to stop; this handler does not
            ' wait for it.
            isAutoFocusThrRun = False
        End If

        If TimerClose.Enabled = False Then
            e.Cancel = True
            TimerClose.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs after the staged close: settings are saved to Config and the registry, and the
    ''' ImagesJoin window is closed if it is showing.
    ''' </summary>
    Private Sub Scan_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        SaveConfig()

        FilePropertie.isOpen = False
        If ImagesJoin.Visible = True Then
            ImagesJoin.Close()
        End If
    End Sub

    ''' <summary>
    ''' Startup order matters here: the window is sized, other instances are handled, Config is
    ''' loaded before any control reads it, and the camera poll starts. The window is then centred
    ''' and settings are written back.
    ''' </summary>
    Private Sub Scan_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Mylayout As Rectangle
        Mylayout = Screen.PrimaryScreen.WorkingArea
        ' If either side of the window is as large as the working area or larger, both sides are
        ' set to the working area, not just the one that is too big.
        If Mylayout.Height <= Me.Height Or Screen.PrimaryScreen.WorkingArea.Width <= Me.Width Then
            Height = Screen.PrimaryScreen.WorkingArea.Height
            Width = Screen.PrimaryScreen.WorkingArea.Width
        End If

        Dim count As Integer = 0

        For Each proc As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses() '获取所有进程
            ' Under Mono the name is read after the list is made and throws for a process that has
            ' ended meanwhile: such a process is skipped.
            Dim procName As String
            Try
                procName = proc.ProcessName
            Catch ex As InvalidOperationException
                Continue For
            End Try
            ' This counts the processes with this name, the running program included, so a count
            ' above 1 means another instance exists.
            If procName = "SyvolioScan_Window_2010" Then
                count = count + 1
            End If

            If procName = "SyvolioView_2012" Then
                ' Processes with these two names are asked to close their main window, not killed.
                proc.CloseMainWindow()

            End If

            If procName = "SyvolioShow" Then
                proc.CloseMainWindow()

            End If
        Next

        ' When more than one process has this name, the first one other than this instance is
        ' killed.
        If count > 1 Then
            For Each proce As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName("SyvolioScan_Window_2010") '获取所有进程
                ' Only the first other instance found is killed; if three or more are running, the
                ' rest are left alone.
                If proce.ProcessName = "SyvolioScan_Window_2010" AndAlso proce.Id <> Process.GetCurrentProcess().Id Then
                    proce.Kill()
                    Exit For
                End If
            Next
        End If

        mCaptureType = CaptureType.pNormalCapture

        ' Config has to be filled before the naming controls below are set from it.
        ConfigInit()

        TextBox命名.Text = Config.命名规则
        TextBox后缀.Text = Config.命名后缀
        ' Naming modes 1 to 4 each check one radio button; any other stored value leaves the
        ' buttons as the designer set them.
        If Config.命名方式 = 1 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        ElseIf Config.命名方式 = 2 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = True
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        ElseIf Config.命名方式 = 3 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = True
            RadioButton4.Checked = False
        ElseIf Config.命名方式 = 4 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = True
        End If
        If Config.isDelBackCol = True Then
            CheckBoxDelBackCol.Checked = True
        Else
            CheckBoxDelBackCol.Checked = False
        End If


        If CheckDevice() = True Then
            Timer_CheckDev.Enabled = True
        Else
            MsgBox("未发现合适的摄像头")
            Me.Close()
        End If
        ' The poll timer is enabled again after the if, whatever CheckDevice returned.
        Timer_CheckDev.Enabled = True

        CamControl_Load()

        ' Centring divides with /, which gives a Double that is rounded when stored. For example,
        ' a 1040-pixel working height and a 700-pixel form give Top = 170.
        Top = (Screen.PrimaryScreen.WorkingArea.Height - Height) / 2 '设置Form所显示的位置为居中
        Left = (Screen.PrimaryScreen.WorkingArea.Width - Width) / 2

        ' Saving right after load writes the loaded or default settings straight back to the
        ' registry.
        SaveConfig()
        FilePropertie.isOpen = False
        bm_缓存 = New System.Drawing.Bitmap(240, 320)
        PrintDocument1 = New System.Drawing.Printing.PrintDocument

        '载入dll的初始化函数
        initdll()

    End Sub

    ''' <summary>
    ''' Keeps ToolStrip1 centred across GroupBox15, and refits the preview to the new size while the
    ''' main camera is open.
    ''' </summary>
    Private Sub Scan_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ToolStrip1.Left = (GroupBox15.Width - ToolStrip1.Width) / 2


        If isOpenMainCam = True Then
            SuitableSize()
        End If
    End Sub

    Private Sub Scan_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim tempwheel As Double
        ' Delta is 120 per wheel notch. With 3 scroll lines, 120*3/150 = 2.4; a positive result
        ' zooms out and any other result zooms in. It is not rounded, so a small delta keeps its sign.
        tempwheel = e.Delta * SystemInformation.MouseWheelScrollLines / 150
        If tempwheel > 0 Then
            If JoinInMainCam = False Then
                ZoomOut()
            End If

        Else
            If JoinInMainCam = False Then
                ZoomIn()
            End If

        End If

    End Sub


    ''' <summary>
    ''' The rotate, zoom and size buttons all do nothing until the main camera is open. Zoom and
    ''' size also do nothing in join mode (JoinInMainCam).
    ''' </summary>
    Private Sub ToolStripButton左旋_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton左旋.Click
        If isOpenMainCam = True Then
            RoatR()
        End If
    End Sub

    Private Sub ToolStripButton右旋_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton右旋.Click
        If isOpenMainCam = True Then
            RoatL()
        End If
    End Sub

    Private Sub ToolStripButton缩小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton缩小.Click
        If isOpenMainCam = True Then
            If JoinInMainCam = False Then
                ZoomIn()
            End If


        End If
    End Sub

    Private Sub ToolStripButton放大_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton放大.Click
        If isOpenMainCam = True Then
            If JoinInMainCam = False Then
                ZoomOut()
            End If

        End If
    End Sub


    ''' <summary>
    ''' The buttons whose names end in 1 run the same actions as the buttons above.
    ''' </summary>
    Private Sub ToolStripButton左旋1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton左旋1.Click
        If isOpenMainCam = True Then
            RoatR()
        End If
    End Sub

    Private Sub ToolStripButton右旋1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton右旋1.Click
        If isOpenMainCam = True Then
            RoatL()
        End If
    End Sub

    Private Sub ToolStripButton缩小1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton缩小1.Click
        If isOpenMainCam = True Then
            If JoinInMainCam = False Then
                ZoomIn()
            End If

        End If
    End Sub

    Private Sub ToolStripButton放大1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton放大1.Click
        If isOpenMainCam = True Then
            If JoinInMainCam = False Then
                ZoomOut()
            End If

        End If
    End Sub

    Private Sub ToolStripButton实际像素_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton实际像素.Click
        If isOpenMainCam = True Then
            If JoinInMainCam = False Then
                RealitySize()
            End If

        End If
    End Sub

    Private Sub ToolStripButton适合大小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton适合大小.Click
        If isOpenMainCam = True Then
            If JoinInMainCam = False Then
                SuitableSize()
            End If

        End If
    End Sub

    ''' <summary>
    ''' The close goes through Scan_FormClosing, so the cameras are shut down by the staged
    ''' TimerClose sequence.
    ''' </summary>
    Private Sub ToolStripButton退出_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton退出.Click


        Me.Close()


    End Sub

    '识别身份证之后，再键拍摄，识别窗体不关闭，先激活主窗体时拍照
    Private Sub Scan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' F12 or Enter takes a shot. Mono: the Enter that ends a rename comes here too (its
        ' label editor is a managed TextBox), and takes none.
        If ListView1.LabelEdit Then Return
        ' Or here compares both keys without short-circuiting; that makes no difference, because
        ' both sides are plain comparisons.
        If e.KeyValue = Keys.F12 Or e.KeyValue = Keys.Enter Then
            If JoinInMainCam = True Then
                ' In join mode the preview is first refitted to its normal size before the shot.
                SuitableSize()
            End If

            '识别身份证时拍摄，变成纠偏按钮
            If isSFZshoot = True Then
                '识别信息还没返回时，直接照相
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "SFZ_out.jpg") Then


                    ' While the ID-card output file exists, the key press takes no shot at all.
                    Exit Sub

                Else
                    ' Otherwise ID-card mode turns automatic deskewing on, both in Config and in
                    ' its checkbox, before the shot.
                    Config.是否纠偏 = True
                    If CheckBox自动纠偏.Checked = False Then
                        CheckBox自动纠偏.Checked = True
                    End If
                End If

            End If

            ' No image is captured here: the key only sets isGetBmp (and isJoinTakePhoto when
            ' joining with the second camera open), and capture happens wherever those flags are
            ' read. In smart-shoot mode (isWiseShoot) nothing is set.
            If isWiseShoot = False Then
                If JoinInMainCam = True And isOpenSecCam = True Then
                    isJoinTakePhoto = True
                End If
                isGetBmp = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Hides the side panels, remembers the window bounds, and makes the window and the preview
    ''' panel Panel11 cover the whole screen. The Panel8 toolbar sits bottom-centre, and Timer1
    ''' hides it while the mouse is idle.
    ''' </summary>
    Private Sub ToolStripButton全屏_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton全屏.Click
        Panel6.Visible = False
        TabControl1.Visible = False
        ListView1.Visible = False
        GroupBox9.Visible = False


        ' These four values are the only record of the normal layout; ToolStripButton退出全屏_Click
        ' restores the window from them.
        ScanFormTop = Me.Top
        ScanFormLeft = Me.Left
        ScanFormWidth = Me.Width
        ScanFormHeight = Me.Height

        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' Mono resizes its window only when a bound changes value, and the border change alone
        ' leaves the window at its old client size: the height is changed once before it is set.
        Me.Height = Screen.PrimaryScreen.Bounds.Height - 1
        Me.Height = (Screen.PrimaryScreen.Bounds.Height)
        Width = Screen.PrimaryScreen.Bounds.Width
        Me.WindowState = FormWindowState.Normal
        Me.Top = 0
        Me.Left = 0

        Panel11.Height = Screen.PrimaryScreen.Bounds.Height
        Panel11.Width = Screen.PrimaryScreen.Bounds.Width
        Panel11.Top = 0
        Panel11.Left = 0

        Panel8.Top = Panel11.Height - Panel8.Height
        Panel8.Left = (Panel11.Width - Panel8.Width) / 2
        Panel8.BringToFront()

        Timer1.Enabled = True

        If isOpenMainCam Then
            SuitableSize()
        End If

    End Sub

    ''' <summary>
    ''' Reverses fullscreen: the border comes back first, and then the saved bounds are restored so
    ''' the border is taken into account. The preview panel is placed back at (175, 5), sized from
    ''' Panel6 and GroupBox15, and the idle timer is stopped.
    ''' </summary>
    Private Sub ToolStripButton退出全屏_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton退出全屏.Click
        FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Me.Top = ScanFormTop
        Me.Left = ScanFormLeft
        Me.Width = ScanFormWidth
        ' As on entering fullscreen, Mono resizes the window with its border only for a changed height.
        Me.Height = ScanFormHeight - 1
        Me.Height = ScanFormHeight


        Panel6.Visible = True
        TabControl1.Visible = True
        ListView1.Visible = True
        GroupBox9.Visible = True


        Panel8.SendToBack()
        ' The toolbar stays at the screen's bottom, which Mono's thinner frame leaves inside the
        ' window: it is hidden until Timer1 shows it again in fullscreen.
        Panel8.Visible = False
        Panel11.Top = 5
        Panel11.Left = 175

        Panel11.Height = Panel6.Top - Panel11.Top
        Panel11.Width = GroupBox15.Width

        If isOpenMainCam Then
            SuitableSize()
        End If

        Timer1.Enabled = False

    End Sub

    ''' <summary>
    ''' Hides the fullscreen toolbar once the cursor has not moved for 26 ticks in a row; any
    ''' movement shows it again and restarts the count.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Math.Abs(...) = 0 is the same as an exact equality test; the position is compared with
        ' the one stored at the end of the previous tick.
        If Math.Abs(Windows.Forms.Cursor.Position.X - CursorX) = 0 And Math.Abs(Windows.Forms.Cursor.Position.Y - CursorY) = 0 Then
            CurCount = CurCount + 1
        End If

        If Math.Abs(Windows.Forms.Cursor.Position.X - CursorX) > 0 Or Math.Abs(Windows.Forms.Cursor.Position.Y - CursorY) > 0 Then
            Panel8.Visible = True
            CurCount = 0
        End If

        If CurCount > 25 Then
            Panel8.Visible = False
        End If

        CursorX = Windows.Forms.Cursor.Position.X
        CursorY = Windows.Forms.Cursor.Position.Y
    End Sub

    ''' <summary>
    ''' Lists the cameras, picks camera 0 as main, chooses a video mode and resolution from what it
    ''' reports, opens it, and loads its image controls. It returns early, without opening anything,
    ''' if there is no camera, the format is unknown, or no widths are reported.
    ''' </summary>
    Public Sub CheckPix_OpenMainCam()

        Dim i, j As Integer
        Dim camNum As Integer = CAMAPI_CameraCount()
        If camNum <= 0 Then
            Return
        End If

        ComboBox主摄像头.Items.Clear()

        ' The secondary list is emptied here and not refilled; Timer_CheckDev_Tick fills both
        ' lists when the camera count changes.
        ComboBox副摄像头.Items.Clear()
        ' The name buffer has 2049 bytes, and the whole buffer is decoded as GB2312 for each
        ' camera.
        Dim cpaName(2048) As Byte
        For i = 0 To camNum - 1
            CAMAPI_CameraName(i, cpaName, 2048)
            Dim Usbcam_name As String = ""

            Usbcam_name = System.Text.Encoding.GetEncoding("gb2312").GetString(cpaName)

            ComboBox主摄像头.Items.Add(Usbcam_name)

        Next

        ' isComboboxchange1 is False while the list selection is set from code, and it is set back
        ' to True on both outcomes of OpenCamera.
        isComboboxchange1 = False
        ComboBox主摄像头.SelectedIndex = 0
        myMainCam.id = ComboBox主摄像头.SelectedIndex
        myMainCam.supportMode = GetCamFormat(myMainCam.id)
        j = 1
        ' Each supportMode gives a videoMode and a format index j for the resolution queries.
        ' Modes 1, 3, 5 and 7 give videoMode 1 with j = 1; 2 and 6 give videoMode 0 with j = 2; 4
        ' gives videoMode 0 with j = 4. For example, supportMode 6 gives videoMode 0 and j = 2.
        Select Case myMainCam.supportMode
            Case 1
                myMainCam.videoMode = 1
                j = 1

            Case 2
                myMainCam.videoMode = 0
                j = 2

            Case 3
                myMainCam.videoMode = 1
                j = 1

            Case 4
                myMainCam.videoMode = 0
                j = 4

            Case 5
                myMainCam.videoMode = 1
                j = 1

            Case 6
                myMainCam.videoMode = 0
                j = 2

            Case 7
                myMainCam.videoMode = 1
                j = 1

            Case Else
                Return
        End Select

        mImgWidth = GetCamPixWidths(myMainCam.id, j)
        mImgHeight = GetCamPixHeights(myMainCam.id, j)

        ' Only the width array is checked for Nothing or no entries.
        If mImgWidth Is Nothing OrElse mImgWidth.Length = 0 Then
            Return
        End If

        ' Finds the first entry with the largest width and takes its height from the same index.
        ' For example, widths {640, 1600, 1280} give maxIndex 1.
        Dim maxImg As Integer = mImgWidth(0)
        Dim maxIndex As Integer = 0
        For i = 0 To mImgWidth.Length - 1
            If maxImg < mImgWidth(i) Then
                maxImg = mImgWidth(i)
                maxIndex = i
            End If
        Next

        myMainCam.maxWidth = mImgWidth(maxIndex)
        myMainCam.maxHeight = mImgHeight(maxIndex)

        myMainCam.width = myMainCam.maxWidth
        myMainCam.height = myMainCam.maxHeight
        ComboBox主头分辨率.Items.Clear()

        Dim tempym As Integer
        ' ResolutionStr is split at its last "*", so "1280*960" gives "1280" and "960". Without a
        ' "*", Substring(0, -1) throws, and non-numeric parts make CInt throw.
        tempym = Config.ResolutionStr.LastIndexOf("*")
        Dim picwidth As String = Config.ResolutionStr.Substring(0, tempym)
        Dim picheight As String = Config.ResolutionStr.Substring(tempym + 1, Config.ResolutionStr.Length - tempym - 1)

        For i = 0 To mImgWidth.Length - 1
            ' If the saved resolution is in the reported list, that entry replaces the maximum as
            ' both the open size and the selected index.
            If mImgWidth(i) = CInt(picwidth) And mImgHeight(i) = CInt(picheight) Then
                maxIndex = i
                myMainCam.width = mImgWidth(i)
                myMainCam.height = mImgHeight(i)
                Exit For
            End If
        Next

        ' For these two maximum widths an extra fixed entry is put first and selected, which
        ' shifts the list by one against mImgWidth. The camera is still opened with
        ' myMainCam.width and height, not with that entry.
        If myMainCam.maxWidth = 3264 Then
            ComboBox主头分辨率.Items.Add(CStr(3672) + "*" + CStr(2856))
            For i = 0 To mImgWidth.Length - 1

                ComboBox主头分辨率.Items.Add(CStr(mImgWidth(i)) + "*" + CStr(mImgHeight(i)))

            Next
            ComboBox主头分辨率.SelectedIndex = 0
        ElseIf myMainCam.maxWidth = 1600 Then
            ComboBox主头分辨率.Items.Add(CStr(2000) + "*" + CStr(1600))
            For i = 0 To mImgWidth.Length - 1

                ComboBox主头分辨率.Items.Add(CStr(mImgWidth(i)) + "*" + CStr(mImgHeight(i)))

            Next
            ComboBox主头分辨率.SelectedIndex = 0
        Else
            For i = 0 To mImgWidth.Length - 1

                ComboBox主头分辨率.Items.Add(CStr(mImgWidth(i)) + "*" + CStr(mImgHeight(i)))

            Next
            ' Only in this branch do the list positions match mImgWidth, so maxIndex can be used
            ' as the selection directly.
            ComboBox主头分辨率.SelectedIndex = maxIndex

        End If


        Dim retOpen As Integer

        retOpen = OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height)
        ' A return value of 0 is taken as success; any other value leaves isOpenMainCam False, so
        ' the next poll tick tries again.
        If retOpen = 0 Then
            isOpenMainCam = True

            FilePropertie.isOpen = True

            SuitableSize()

            Get_Set_Ctr()
            ' Config is copied into ConfigTwo by marshalling it to unmanaged memory and reading it
            ' back, after Get_Set_Ctr has updated brightness and exposure. DestroyStructure
            ' releases what StructureToPtr allocated for reference fields before the block itself
            ' is freed.
            Dim ps As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(Config))
            System.Runtime.InteropServices.Marshal.StructureToPtr(Config, ps, False)
            ConfigTwo = System.Runtime.InteropServices.Marshal.PtrToStructure(ps, GetType(configObject))
            System.Runtime.InteropServices.Marshal.DestroyStructure(ps, GetType(configObject))
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ps)

        Else
            isComboboxchange1 = True
            Return
        End If


        isComboboxchange1 = True
    End Sub

    ''' <summary>
    ''' Polls the camera count. If cameras are present and the main one is not open, it opens it. If
    ''' the count changes while it is open, it refills both name lists. If the count falls to zero,
    ''' it closes the camera and clears the camera UI once.
    ''' </summary>
    Private Sub Timer_CheckDev_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_CheckDev.Tick
        Dim camNum As Integer

        camNum = CAMAPI_CameraCount()
        If camNum > 0 Then
            isExistCam = True
            If isOpenMainCam = False Then
                allCamCount = camNum

                ' The timer is paused during the open, so no tick can start another open while
                ' this one is still running.
                Timer_CheckDev.Enabled = False

                CheckPix_OpenMainCam()

                Timer_CheckDev.Enabled = True
            End If


            If isOpenMainCam = True Then
                ' allCamCount is set just before the open, so on the tick that opens the camera
                ' the counts match and the lists are not rebuilt.
                If camNum <> allCamCount Then
                    ComboBox主摄像头.Items.Clear()
                    ComboBox副摄像头.Items.Clear()
                    Dim i As Integer

                    Dim cpaName(2048) As Byte
                    For i = 0 To camNum - 1
                        CAMAPI_CameraName(i, cpaName, 2048)
                        Dim Usbcam_name As String = ""

                        Usbcam_name = System.Text.Encoding.GetEncoding("gb2312").GetString(cpaName)

                        ComboBox主摄像头.Items.Add(Usbcam_name)
                        ComboBox副摄像头.Items.Add(Usbcam_name)
                    Next
                    allCamCount = camNum
                End If
            End If

        Else
            ' isExistCam makes this teardown happen once per loss of all cameras, not on every
            ' tick while none are connected.
            If isExistCam = True Then
                isExistCam = False
                CloseCamera()
                isOpenMainCam = False
                FilePropertie.isOpen = False
                ComboBox主摄像头.Items.Clear()
                ComboBox副摄像头.Items.Clear()
                ComboBox副头分辨率.Items.Clear()
                ComboBox主头分辨率.Items.Clear()
                CheckBox打开副摄像头.Checked = False
                Panel10.Hide()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the brightness and exposure sliders to the camera's own ranges and picks a value for
    ''' each: either the saved value, or the camera default when the saved one is outside the range
    ''' or above 99.
    ''' </summary>
    Private Sub Get_Set_Ctr()
        Dim min_tmp As Integer
        Dim max_tmp As Integer
        Dim step_tmp As Integer
        Dim flags_tmp As Integer
        Dim cur_data As Integer

        '获取亮度控件值和默认值

        '第一次打开，默认设置值为默认值
        If Config.亮度值 > 99 Then
            CAM_ProGetA(0, min_tmp, max_tmp, step_tmp, 亮度默认值, 0, 0)
            ' Minimum and Maximum are set before Value, because a TrackBar throws if Value is
            ' outside its current range.
            TrackBar亮度.Minimum = min_tmp
            TrackBar亮度.Maximum = max_tmp
            ' On this path the default is only shown and stored; CAM_ProSetA is not called, so the
            ' camera keeps its current brightness.
            Config.亮度值 = 亮度默认值
            TrackBar亮度.Value = Config.亮度值
            Label亮度.Text = Config.亮度值
        Else
            CAM_ProGetA(0, min_tmp, max_tmp, step_tmp, 亮度默认值, flags_tmp, cur_data)

            TrackBar亮度.Minimum = min_tmp
            TrackBar亮度.Maximum = max_tmp


            '修改配置使用了其它摄像头配置，则用摄像头自己的默认值

            If Config.亮度值 < min_tmp Or Config.亮度值 > max_tmp Then
                ' A saved value from another camera that is outside this camera's range falls back
                ' to this camera's default before it is sent.
                Config.亮度值 = 亮度默认值
            End If

            CAM_ProSetA(0, Config.亮度值, 2)

            TrackBar亮度.Value = Config.亮度值
            Label亮度.Text = Config.亮度值
        End If

        '获取曝光控件值和默认值

        '自动曝光情况下，实际设置的是曝光的手动选择，检测是否自动的
        If Config.是否自动曝光 = False Then
            If Config.曝光值 > 99 Then
                CAM_CtlGetA(4, 曝光最小值, 曝光最大值, step_tmp, 曝光默认值, 0, 0)
                TrackBar曝光.Minimum = 曝光最小值
                TrackBar曝光.Maximum = 曝光最大值

                ' A first-time manual exposure starts two steps above the minimum. For example, a
                ' range of -13..-1 gives -11, while a range of -13..-12 fails the check and uses
                ' the default.
                Config.曝光值 = 曝光最小值 + 2
                If Config.曝光值 < 曝光最小值 Or Config.曝光值 > 曝光最大值 Then
                    Config.曝光值 = 曝光默认值

                End If

                TrackBar曝光.Value = Config.曝光值
                CAM_CtlSetA(4, Config.曝光值, 0)
                Label曝光.Text = Config.曝光值
            Else
                CAM_CtlGetA(4, 曝光最小值, 曝光最大值, step_tmp, 曝光默认值, 0, 0)
                TrackBar曝光.Minimum = 曝光最小值
                TrackBar曝光.Maximum = 曝光最大值
                If Config.曝光值 < 曝光最小值 Or Config.曝光值 > 曝光最大值 Then
                    Config.曝光值 = 曝光默认值
                End If
                CAM_CtlSetA(4, Config.曝光值, 0)

                TrackBar曝光.Value = Config.曝光值
                Label曝光.Text = Config.曝光值
            End If

            CheckBox自动曝光.Checked = False

        Else

            ' With auto exposure on, the default is stored and shown but not sent to the camera.
            CAM_CtlGetA(4, 曝光最小值, 曝光最大值, step_tmp, 曝光默认值, 0, 0)
            TrackBar曝光.Minimum = 曝光最小值
            TrackBar曝光.Maximum = 曝光最大值
            Config.曝光值 = 曝光默认值

            TrackBar曝光.Value = Config.曝光值
            Label曝光.Text = Config.曝光值

            CheckBox自动曝光.Checked = True

        End If
    End Sub

    '初始化各种配置
    Public Sub ConfigInit()
        ' The default save folder is MyIMG under the user's Documents folder; it is shown in the
        ' textbox before ReadRegistry2 gets it.
        Dim tmpSavepath As String
        tmpSavepath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + IO.Path.DirectorySeparatorChar + "MyIMG"
        TextBox文件目录.Text = tmpSavepath

        '读取注册表，返回值是界面控件值，后面界面设置全局配置变量
        ReadRegistry2(tmpSavepath)

        ' getConfigParameter runs after the registry read, so it works on the values that read
        ' returned.
        getConfigParameter()

    End Sub

    '关闭窗体，存储配置
    Public Sub SaveConfig()

        ' The current combo indexes and watermark settings are copied into Config first, so
        ' setConfigParameter and WriteRegistry2 see the current values. Scan_Load and
        ' Scan_FormClosed both call this.
        Config.文件格式Index = ComboBox文件类型.SelectedIndex
        Config.颜色格式Index = ComboBox颜色格式.SelectedIndex

        Config.水印内容 = mWaterMark.水印内容
        Config.字体Index = mWaterMark.字体Index

        Config.水印颜色选择Index = mWaterMark.colorIndex
        Config.水印偏移X = mWaterMark.offsetX
        Config.水印偏移Y = mWaterMark.offsetY

        Config.是否添加时间 = mWaterMark.isAddTime
        Config.fontsize = mWaterMark.fontsize
        Config.alpa = mWaterMark.alpa

        setConfigParameter()
        WriteRegistry2()
    End Sub

End Class

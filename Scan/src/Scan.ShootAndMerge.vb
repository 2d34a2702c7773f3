' Handles the capture buttons and the merging of two or four captured frames into one image. The
' click handlers only set mode values and flags such as isGetBmp, isJoinTakePhoto and isGetSecBmp.
' Frames are handed to 合并拍照 or 身份证合并拍照, which copy each frame into oneBmp to fourBmp, show a
' quarter-size preview and, after the last frame, enable Timer图像合并. That timer's tick calls 图像合并函数
' or 身份证合并函数, which stack the frames on a white canvas, name and save the result, add a thumbnail
' to ListView1 and dispose the frames. takePhotoCount, mergeCount, mergeDire, close_state and the
' frame bitmaps are shared state, so every frame the chosen count needs must be stored before the
' merge tick runs.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports System.Media
Imports System.Security.Principal
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text


Imports System.Runtime.InteropServices.Marshal

Partial Public Class Scan


    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks the capture as a normal one and rejects a custom naming rule that fails CheckNameRule.
    ''' It then raises the flags that request a frame, but only when isWiseShoot is off.
    ''' </summary>
    Private Sub Button主头拍照_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button主头拍照.Click
        mCaptureType = CaptureType.pNormalCapture
        If CheckNameRule() = False Then
            MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            Exit Sub
        End If

        If JoinInMainCam = True Then
            SuitableSize()
        End If


        If isWiseShoot = False Then

            ' With the main camera joined and the second camera open, a joint photo is requested.
            ' With only the second camera open, a second-camera frame is requested. In every case
            ' inside this branch isGetBmp is set.
            If JoinInMainCam = True And isOpenSecCam = True Then
                isJoinTakePhoto = True
            ElseIf isOpenSecCam = True Then
                isGetSecBmp = True
            End If

            isGetBmp = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the main button, this handler skips the naming check, leaves mCaptureType unchanged
    ''' and never requests a second-camera-only frame.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button12.Click
        '抓取图像
        If isSFZshoot = True Then
            ' ID-card shooting forces deskewing on, both in Config and on the checkbox, so that
            ' the two agree.
            Config.是否纠偏 = True
            If CheckBox自动纠偏.Checked = False Then
                CheckBox自动纠偏.Checked = True
            End If
        End If


        If isWiseShoot = False Then
            If JoinInMainCam = True And isOpenSecCam = True Then
                isJoinTakePhoto = True
            End If
            isGetBmp = True
        End If

    End Sub

    ''开始定时抓图 -2009.1.13

    Private Sub Button定时连拍_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button定时连拍.Click
        ' Only opens the TimingShot dialog and disables the controls. The shots themselves come
        ' from Timer连拍 ticks.
        mCaptureType = CaptureType.pTimingCapture
        If isWiseShoot = False Then
            TimingShot.Show()
            control_disable()
        End If

    End Sub


    ''' <summary>
    ''' Each tick requests one auto-cropped capture through OtherType_AutoCut and OtherType_Capture
    ''' and shows the running count. Example: with AllCount 3, ticks one to three raise shotCount to
    ''' 1, 2 and 3. On the third tick the timer stops and Start and Stop are swapped back. shotCount
    ''' is not reset here, and with AllCount 0 or less a tick does nothing.
    ''' </summary>
    Private Sub Timer连拍_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer连拍.Tick

        If shotCount < TimingShot.AllCount Then
            OtherType_AutoCut = True
            OtherType_Capture = True
            shotCount = shotCount + 1
            TimingShot.Label4.Text = shotCount
            If TimingShot.Label4.Visible = False Then
                TimingShot.Label4.Visible = True
            End If
            If shotCount >= TimingShot.AllCount Then
                Me.Timer连拍.Enabled = False
                TimingShot.Button开始.Enabled = True
                TimingShot.Button停止.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the two sides of an ID card. It reads takePhotoCount but does not increment it, so
    ''' the counter must be advanced before each call. Any value other than 1 or 2 does nothing.
    ''' </summary>
    Public Sub 身份证合并拍照(ByVal bm As Bitmap)
        Dim g As Graphics
        If takePhotoCount = 1 Then
            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            ' bm is drawn into a new bitmap of the same size, so oneBmp is a separate object from
            ' bm.
            oneBmp = New Bitmap(bm.Width, bm.Height)
            g = Graphics.FromImage(oneBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()

            If backGroupBmp IsNot Nothing Then
                backGroupBmp.Dispose()
            End If

            ' Previews are a quarter of the frame size by integer division. For example, a
            ' 2000x1500 frame gives a 500x375 preview.
            backGroupBmp = New Bitmap(bm.Width \ 4, bm.Height \ 4)
            Dim g_bg As Graphics = Graphics.FromImage(backGroupBmp)
            g_bg.DrawImage(oneBmp, 0, 0, bm.Width \ 4, bm.Height \ 4)
            g_bg.Dispose()
            IdCardDlg.PictureBox1.BackgroundImage = backGroupBmp

            ' PictureBox2 gets a red text prompt, drawn onto a bitmap the size of that box, until
            ' the second side arrives.
            Dim bmpTmp As Bitmap = New Bitmap(IdCardDlg.PictureBox2.Width, IdCardDlg.PictureBox2.Height)
            g = Graphics.FromImage(bmpTmp)
            Dim f As Font = New Font("宋体", 14)
            Dim drawBrush As SolidBrush = New SolidBrush(Color.Red)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawString("请把身份证翻转拍照", f, drawBrush, New PointF(2, 2))
            g.Dispose()
            f.Dispose()
            drawBrush.Dispose()
            IdCardDlg.PictureBox2.BackgroundImage = bmpTmp
        ElseIf takePhotoCount = 2 Then
            If twoBmp IsNot Nothing Then
                twoBmp.Dispose()
            End If

            twoBmp = New Bitmap(bm.Width, bm.Height)
            g = Graphics.FromImage(twoBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()

            ' The first side's preview stays in PictureBox1; the hint it showed in PictureBox2 goes.
            IdCardDlg.PictureBox2.BackgroundImage?.Dispose()
            backGroupBmp = New Bitmap(bm.Width \ 4, bm.Height \ 4)
            Dim g_bg As Graphics = Graphics.FromImage(backGroupBmp)
            g_bg.DrawImage(twoBmp, 0, 0, bm.Width \ 4, bm.Height \ 4)
            g_bg.Dispose()
            IdCardDlg.PictureBox2.BackgroundImage = backGroupBmp

            ' Starting the merge timer hands the work to Timer图像合并_Tick. Resetting the counter
            ' makes the next card begin again at side 1.
            Timer图像合并.Enabled = True
            takePhotoCount = 0

        End If

    End Sub

    ''' <summary>
    ''' In ID-card mode close_state counts ticks. Tick 1 merges the two sides, tick 8 closes the
    ''' dialog and tick 13 stops the timer, resets the counter and prints printpath if requested.
    ''' printpath is set by 身份证合并函数 on tick 1.
    ''' </summary>
    Private Sub Timer图像合并_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer图像合并.Tick
        If mCaptureType = CaptureType.pIdCard Then
            close_state = close_state + 1
            If close_state = 1 Then
                身份证合并函数()
            End If
            If close_state = 8 Then
                IdCardDlg.Close()
            End If
            If close_state > 12 Then
                close_state = 0
                Timer图像合并.Enabled = False
                If isPrintIdCardImage = True Then
                    CopyToPrint(printpath)
                End If
            End If

        Else
            ' The timer is disabled before merging so that the merge runs only once per round.
            Timer图像合并.Enabled = False
            图像合并函数()

            ImagesJoin.Label1.Text = "合并完成"
        End If

    End Sub
    ''' <summary>
    ''' Increments takePhotoCount itself, then stores the frame in the slot for that count and shows
    ''' its preview and number in ImagesJoin.
    ''' </summary>
    Public Sub 合并拍照(ByVal bm As Bitmap)
        takePhotoCount = takePhotoCount + 1
        If takePhotoCount = 1 Then
            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            oneBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(oneBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()

            If backGroupBmp IsNot Nothing Then
                backGroupBmp.Dispose()
            End If
            backGroupBmp = New Bitmap(bm.Width \ 4, bm.Height \ 4)
            Dim g_bg As Graphics = Graphics.FromImage(backGroupBmp)
            g_bg.DrawImage(oneBmp, 0, 0, bm.Width \ 4, bm.Height \ 4)
            g_bg.Dispose()

            ImagesJoin.PictureBox1.BackgroundImage = backGroupBmp
            ImagesJoin.Label1.Text = "1"
        ElseIf takePhotoCount = 2 Then

            If twoBmp IsNot Nothing Then
                twoBmp.Dispose()
            End If
            twoBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(twoBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()

            If backGroupBmp IsNot Nothing Then
                backGroupBmp.Dispose()
            End If
            backGroupBmp = New Bitmap(bm.Width \ 4, bm.Height \ 4)
            Dim g_bg As Graphics = Graphics.FromImage(backGroupBmp)
            g_bg.DrawImage(twoBmp, 0, 0, bm.Width \ 4, bm.Height \ 4)
            g_bg.Dispose()
            ImagesJoin.PictureBox1.BackgroundImage = backGroupBmp
            ImagesJoin.Label1.Text = "2"
            '拍两张的时候
            If mergeCount = 2 Then
                ImagesJoin.Label1.Text = "2 正在合并..."
                Timer图像合并.Enabled = True
                takePhotoCount = 0
            End If

        ElseIf takePhotoCount = 3 Then
            If threeBmp IsNot Nothing Then
                threeBmp.Dispose()
            End If
            threeBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(threeBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()

            If backGroupBmp IsNot Nothing Then
                backGroupBmp.Dispose()
            End If
            backGroupBmp = New Bitmap(bm.Width \ 4, bm.Height \ 4)
            Dim g_bg As Graphics = Graphics.FromImage(backGroupBmp)
            g_bg.DrawImage(threeBmp, 0, 0, bm.Width \ 4, bm.Height \ 4)
            g_bg.Dispose()

            ImagesJoin.PictureBox1.BackgroundImage = backGroupBmp
            ImagesJoin.Label1.Text = "3"

        ElseIf takePhotoCount = 4 Then
            If fourBmp IsNot Nothing Then
                fourBmp.Dispose()
            End If
            fourBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(fourBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()


            If backGroupBmp IsNot Nothing Then
                backGroupBmp.Dispose()
            End If
            backGroupBmp = New Bitmap(bm.Width \ 4, bm.Height \ 4)
            Dim g_bg As Graphics = Graphics.FromImage(backGroupBmp)
            g_bg.DrawImage(fourBmp, 0, 0, bm.Width \ 4, bm.Height \ 4)
            g_bg.Dispose()

            ImagesJoin.PictureBox1.BackgroundImage = backGroupBmp
            ImagesJoin.Label1.Text = "4"

            If mergeCount = 4 Then
                ImagesJoin.Label1.Text = "4 正在合并..."
                Timer图像合并.Enabled = True
            End If
            ' The fourth shot always ends the round, also when the count was switched to two.
            takePhotoCount = 0

        End If

    End Sub
    ''' <summary>
    ''' Stacks the first side above the second, each centered horizontally on a white canvas as wide
    ''' as the wider side. Example: sides of 1000x600 and 900x620 give a 1000x1220 canvas, with the
    ''' second side drawn at x=50, y=600.
    ''' </summary>
    Public Sub 身份证合并函数()
        Dim myBmp As Bitmap = Nothing
        '求图像加入图像的总宽度
        Dim maxWidth As Integer = 0

        If oneBmp.Width > maxWidth Then
            maxWidth = oneBmp.Width
        End If
        If twoBmp.Width > maxWidth Then
            maxWidth = twoBmp.Width
        End If

        myBmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height)
        Dim g As Graphics = Graphics.FromImage(myBmp)

        g.Clear(Color.White)
        g.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
        g.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
        g.Dispose()

        Dim strSuffix As String = GetSuffix()
        Dim strFile As String = ""
        Dim FileName As String = ""

        ' Naming mode 1 joins the rule and the suffix with "_", or uses the suffix alone when the
        ' rule is empty. Any other mode uses a seconds timestamp.
        If Config.命名方式 = 1 Then
            If Config.命名规则 = "" Then
                FileName = strSuffix
            Else
                FileName = Config.命名规则 + "_" + strSuffix
            End If
        Else
            FileName = Format(Now, "yyyyMMddHHmmss")
        End If

        If myBmp IsNot Nothing Then
            myBmp.SetResolution(h_dpi, h_dpi)
        End If

        ' The ID-card result is always written as JPEG, whatever file type is chosen in
        ' ComboBox文件类型.
        FileName = FileName + ".jpg"
        strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
        Dim eps As New EncoderParameters
        eps.Param(0) = New EncoderParameter(Encoder.Quality, Config.图像质量)
        Dim arrayICI() As ImageCodecInfo
        arrayICI = ImageCodecInfo.GetImageEncoders()
        Dim varEncoder As ImageCodecInfo = Nothing
        Dim varCodecinfo As ImageCodecInfo
        ' Searches the installed encoders for the one with the JPEG MIME type. Its quality is
        ' taken from Config.图像质量.
        For Each varCodecinfo In arrayICI
            If varCodecinfo.MimeType = "image/jpeg" Then
                varEncoder = varCodecinfo
            End If
        Next varCodecinfo

        If strFile <> "" Or varEncoder IsNot Nothing Then
            myBmp.SetResolution(h_dpi, h_dpi)
            myBmp.Save(strFile, varEncoder, eps)
        End If

        Try

            ' Errors while building the thumbnail or the list entry are swallowed, so the saved
            ' file stays on disk even without a list entry.
            Dim bm_thum As Bitmap = GenThumbnail(myBmp)
            ImageList1.Images.Add(bm_thum)

            ' The image index is the item count before the add, which points at the thumbnail just
            ' appended as long as ImageList1 and ListView1 grow together. The item text is the
            ' file name and its Name is the full path.
            ListView1.Items.Add(FileName, ListView1.Items.Count)
            ListView1.Items(ListView1.Items.Count - 1).Name = strFile
            ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
        Catch ex As Exception
        End Try
        myBmp.Dispose()

        '释放拍照图片
        If oneBmp IsNot Nothing Then
            oneBmp.Dispose()
        End If
        If twoBmp IsNot Nothing Then
            twoBmp.Dispose()
        End If

        UpdateSuffix()
        ' Records the saved path for the print step that Timer图像合并_Tick runs on a later tick.
        If isPrintIdCardImage = True Then
            printpath = strFile
            isCopytoprint = True
        End If
    End Sub
    ''' <summary>
    ''' Merges the stored frames. mergeDire 0 stacks them vertically and centers them horizontally;
    ''' any other value places them side by side and centers them vertically. mergeCount must be 2
    ''' or 4, otherwise myBmp stays Nothing.
    ''' </summary>
    Public Sub 图像合并函数()
        Dim myBmp As Bitmap = Nothing
        If mergeDire = 0 Then
            '按照垂直进行拍照
            '求图像加入图像的总宽度
            Dim maxWidth As Integer = 0
            If mergeCount = 2 Then
                If oneBmp.Width > maxWidth Then
                    maxWidth = oneBmp.Width
                End If
                If twoBmp.Width > maxWidth Then
                    maxWidth = twoBmp.Width
                End If

                ' Example: frames of 800x600 and 600x500 give an 800x1100 canvas, with the second
                ' frame at x=100, y=600.
                myBmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height)
                Dim g As Graphics = Graphics.FromImage(myBmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
                g.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
                g.Dispose()

            ElseIf mergeCount = 4 Then
                If oneBmp.Width > maxWidth Then
                    maxWidth = oneBmp.Width
                End If
                If twoBmp.Width > maxWidth Then
                    maxWidth = twoBmp.Width
                End If
                If threeBmp.Width > maxWidth Then
                    maxWidth = threeBmp.Width
                End If
                If fourBmp.Width > maxWidth Then
                    maxWidth = fourBmp.Width
                End If

                myBmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height + threeBmp.Height + fourBmp.Height)
                Dim g As Graphics = Graphics.FromImage(myBmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
                g.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
                g.DrawImage(threeBmp, (maxWidth - threeBmp.Width) \ 2, oneBmp.Height + twoBmp.Height)
                g.DrawImage(fourBmp, (maxWidth - fourBmp.Width) \ 2, oneBmp.Height + twoBmp.Height + threeBmp.Height)
                g.Dispose()

            End If
        Else
            '按照水平方向进行合并
            '求图像加入图像的最大高度
            Dim maxHeight As Integer = 0
            If mergeCount = 2 Then
                If oneBmp.Height > maxHeight Then
                    maxHeight = oneBmp.Height
                End If
                If twoBmp.Height > maxHeight Then
                    maxHeight = twoBmp.Height
                End If

                ' Example: frames of 800x600 and 800x500 give a 1600x600 canvas, with the second
                ' frame at x=800, y=50.
                myBmp = New Bitmap(oneBmp.Width + twoBmp.Width, maxHeight)
                Dim g As Graphics = Graphics.FromImage(myBmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, 0, (maxHeight - oneBmp.Height) \ 2)
                g.DrawImage(twoBmp, oneBmp.Width, (maxHeight - twoBmp.Height) \ 2)
                g.Dispose()

            ElseIf mergeCount = 4 Then
                If oneBmp.Height > maxHeight Then
                    maxHeight = oneBmp.Height
                End If
                If twoBmp.Height > maxHeight Then
                    maxHeight = twoBmp.Height
                End If
                If threeBmp.Height > maxHeight Then
                    maxHeight = threeBmp.Height
                End If
                If fourBmp.Height > maxHeight Then
                    maxHeight = fourBmp.Height
                End If

                myBmp = New Bitmap(oneBmp.Width + twoBmp.Width + threeBmp.Width + fourBmp.Width, maxHeight)
                Dim g As Graphics = Graphics.FromImage(myBmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, 0, (maxHeight - oneBmp.Height) \ 2)
                g.DrawImage(twoBmp, oneBmp.Width, (maxHeight - twoBmp.Height) \ 2)
                g.DrawImage(threeBmp, oneBmp.Width + twoBmp.Width, (maxHeight - threeBmp.Height) \ 2)
                g.DrawImage(fourBmp, oneBmp.Width + twoBmp.Width + threeBmp.Width, (maxHeight - fourBmp.Height) \ 2)
                g.Dispose()

            End If
        End If

        If Config.isCheckDir = 1 Then
            CheckDirection(myBmp)
        End If

        If myMainCam.isWaterMark = True Then
            ' ConfigWaterMark returns a bitmap that replaces myBmp, so every later step works on
            ' the watermarked image.
            myBmp = ConfigWaterMark(myBmp)
        End If

        '加入后缀函数
        Dim strSuffix As String = GetSuffix()
        Dim strFile As String = ""
        Dim FileName As String = ""

        If Config.命名方式 = 1 Then
            If Config.命名规则 = "" Then
                FileName = strSuffix
            Else
                FileName = Config.命名规则 + "_" + strSuffix
            End If
        ElseIf Config.命名方式 = 2 Then
            FileName = Format(Now, "yyyyMMddHHmmss")
        ElseIf Config.命名方式 = 3 Then
            FileName = BarCodeStr
            If FileName = "" Then
                FileName = Format(Now, "yyyyMMddHHmmssfff")
            Else
                If Not BarCounts.ContainsKey(FileName) Then
                    BarCounts(FileName) = 0
                Else
                    BarCounts(FileName) += 1
                    strSuffix = BarCounts(FileName)
                    FileName = FileName & "_" & strSuffix
                End If
            End If
            If FindChar(FileName) Then
                FileName = Format(Now, "yyyyMMddHHmmss")
            End If
        ElseIf Config.命名方式 = 4 Then
            ' Mode 4 asks for a name only during manual shooting. While the WiseShoot or
            ' TimingShot window is visible the last FileNameStr is reused, and an empty one
            ' becomes a timestamp. A mode outside 1 to 4 leaves FileName empty.
            If WiseShoot.Visible = False And TimingShot.Visible = False Then
                InputFileName.ShowDialog()
            End If

            FileName = InputFileName.FileNameStr
            If FileName = "" Then
                FileName = Format(Now, "yyyyMMddHHmmss")
            End If
        End If

        If myBmp IsNot Nothing Then
            myBmp.SetResolution(h_dpi, h_dpi)
        End If

        ' The merged image goes to multiPDFpPro before any single file is written.
        multiPDFpPro(FileName, myBmp)


        ' When PDF combining is on and the source images are not kept, everything is disposed and
        ' the method returns. No single file, thumbnail or UpdateSuffix call follows.
        If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
            myBmp.Dispose()

            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            If twoBmp IsNot Nothing Then
                twoBmp.Dispose()
            End If

            If threeBmp IsNot Nothing Then
                threeBmp.Dispose()
            End If
            If fourBmp IsNot Nothing Then
                fourBmp.Dispose()
            End If

            Exit Sub
        End If


        Dim extSuffix As String = ""
        ' The file type index selects the format: 0 BMP, 1 JPEG, 2 TIFF, 3 PDF, then encrypted by
        ' PdfEncrypt, 4 PNG and 5 GIF. Any other index writes nothing and leaves strFile empty.
        If ComboBox文件类型.SelectedIndex = 1 Then
            extSuffix = ".jpg"
            FileName = FileName + extSuffix
            strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
            Dim eps As New EncoderParameters
            eps.Param(0) = New EncoderParameter(Encoder.Quality, Config.图像质量)
            Dim arrayICI() As ImageCodecInfo
            arrayICI = ImageCodecInfo.GetImageEncoders()
            Dim varEncoder As ImageCodecInfo = Nothing
            Dim varCodecinfo As ImageCodecInfo
            For Each varCodecinfo In arrayICI
                If varCodecinfo.MimeType = "image/jpeg" Then
                    varEncoder = varCodecinfo
                End If
            Next varCodecinfo

            If strFile <> "" Or varEncoder IsNot Nothing Then
                myBmp.SetResolution(h_dpi, h_dpi)
                myBmp.Save(strFile, varEncoder, eps)
            End If
        ElseIf ComboBox文件类型.SelectedIndex = 0 Then

            extSuffix = ".bmp"
            FileName = FileName + extSuffix
            strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
            myBmp.SetResolution(h_dpi, h_dpi)
            myBmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Bmp)

        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
            extSuffix = ".tif"
            FileName = FileName + extSuffix
            strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
            myBmp.SetResolution(h_dpi, h_dpi)
            myBmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Tiff)
        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
            extSuffix = ".pdf"
            FileName = FileName + extSuffix
            strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
            '保存为PDF
            导出PDF函数(strFile, myBmp)
            PdfEncrypt(strFile)
        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
            extSuffix = ".png"
            FileName = FileName + extSuffix
            strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
            myBmp.SetResolution(h_dpi, h_dpi)

            myBmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Png)
        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
            extSuffix = ".gif"
            FileName = FileName + extSuffix
            strFile = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + FileName
            myBmp.SetResolution(h_dpi, h_dpi)
            myBmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Gif)
        End If

        ' The QR text must be read from myBmp here, before it is disposed below.
        If CheckBoxQR.Checked = True Then
            qr.TextBox1.Text = GetQRString(myBmp)
            qr.Show()
            qr.Focus()
        End If

        Try

            Dim bm_thum As Bitmap = GenThumbnail(myBmp)
            ImageList1.Images.Add(bm_thum)

            ListView1.Items.Add(FileName, ListView1.Items.Count)
            ListView1.Items(ListView1.Items.Count - 1).Name = strFile
            ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
        Catch ex As Exception
        End Try
        ' The merged image and all four frames are released once saved and listed, so the next
        ' round must capture fresh frames before it can merge again.
        myBmp.Dispose()

        '释放拍照图片
        If oneBmp IsNot Nothing Then
            oneBmp.Dispose()
        End If
        If twoBmp IsNot Nothing Then
            twoBmp.Dispose()
        End If

        If threeBmp IsNot Nothing Then
            threeBmp.Dispose()
        End If
        If fourBmp IsNot Nothing Then
            fourBmp.Dispose()
        End If
        UpdateSuffix()
    End Sub

    ''' <summary>
    ''' Turning merge mode on syncs the checkboxes from mergeDire and mergeCount, shows ImagesJoin
    ''' and restarts the frame count at 1.
    ''' </summary>
    Private Sub CheckBox图像合并_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox图像合并.CheckedChanged

        '如果选择图像合并时
        If CheckBox图像合并.Checked Then
            Button主头拍照.Text = "合并拍照"
            GroupBoxPCount.Enabled = True
            GroupBoxDir.Enabled = True
            '合并方向
            If mergeDire = 0 Then
                CheckBox垂直.Checked = True
                CheckBox水平.Checked = False
            Else
                CheckBox垂直.Checked = False
                CheckBox水平.Checked = True
            End If
            '合并数量
            If mergeCount = 2 Then
                CheckBoxTwo.Checked = True
                CheckBoxFour.Checked = False
            Else
                CheckBoxTwo.Checked = False
                CheckBoxFour.Checked = True
            End If
            ImagesJoin.Show()
            takePhotoCount = 0

            ' If the main form is too wide to leave room for ImagesJoin, the panel is placed over
            ' the form. Otherwise the pair is centered. Example: working width 1920, panel 300 and
            ' form 1200 give form Left 210 and panel Left 1411.
            If Me.Width > Screen.PrimaryScreen.WorkingArea.Width - ImagesJoin.Width Then
                ImagesJoin.Top = Me.Top + ImagesJoin.Height + 50
                ImagesJoin.Left = Me.Width - ImagesJoin.Width - 25
                ImagesJoin.TopMost = True
            Else
                Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - ImagesJoin.Width - Me.Width) / 2
                Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
                ImagesJoin.Top = Me.Top + 25
                ImagesJoin.Left = Me.Left + Me.Width + 1
                ImagesJoin.TopMost = True
            End If
        Else


            ' Turning merge mode off closes the panel and releases any frames stored so far.
            ImagesJoin.Close()
            GroupBoxPCount.Enabled = False
            GroupBoxDir.Enabled = False
            Button主头拍照.Text = "拍照"

            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            If twoBmp IsNot Nothing Then
                twoBmp.Dispose()
            End If

            If threeBmp IsNot Nothing Then
                threeBmp.Dispose()
            End If
            If fourBmp IsNot Nothing Then
                fourBmp.Dispose()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Setting the other box raises its own CheckedChanged, which agrees with this one. Example:
    ''' unchecking 垂直 checks 水平, whose handler sets mergeDire to 1 and leaves 垂直 false, and this
    ''' handler then also sets 1. So exactly one direction stays checked.
    ''' </summary>
    Private Sub CheckBox垂直_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox垂直.CheckedChanged

        If CheckBox垂直.Checked = True Then
            CheckBox水平.Checked = False
            mergeDire = 0
        Else
            CheckBox水平.Checked = True
            mergeDire = 1
        End If

    End Sub

    Private Sub CheckBox水平_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox水平.CheckedChanged

        If CheckBox水平.Checked = True Then
            CheckBox垂直.Checked = False
            mergeDire = 1
        Else
            CheckBox垂直.Checked = True
            mergeDire = 0
        End If
    End Sub

    ''' <summary>
    ''' Works like the direction pair: unchecking one count box checks the other, so mergeCount is
    ''' always 2 or 4.
    ''' </summary>
    Private Sub CheckBoxTwo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTwo.CheckedChanged
        If CheckBoxTwo.Checked = True Then
            mergeCount = 2
            CheckBoxFour.Checked = False
        Else
            mergeCount = 4
            CheckBoxFour.Checked = True
        End If

    End Sub

    Private Sub CheckBoxFour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFour.CheckedChanged
        If CheckBoxFour.Checked = True Then
            mergeCount = 4
            CheckBoxTwo.Checked = False
        Else
            mergeCount = 2
            CheckBoxTwo.Checked = True
        End If

    End Sub

End Class

' Lists the attached cameras, opens a second camera beside the main one and shows its feed in
' Panel10, a movable box kept inside the main preview Panel11. It also saves captures from the
' second camera in the chosen color mode and file type. Camera capabilities come from
' CAM_EnumFormat: GetCamFormat sums the format codes into a mode number, the Select blocks turn
' that into a video mode and a format code, and GetCamPixWidths returns the widths for that code.
' The arrays sImgWidth/sImgHeight and mImgWidth/mImgHeight are read by the resolution combo's item
' index, so they must be refilled together with the combo. Resolution changes enable Timer2切换 or
' Timer3切换, which close, reopen and stop on three ticks, while iscomboboxchang2 and
' isComboboxchange1 mute the combo handlers during selections made by code.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Drawing.Imaging
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the second-camera list and picks a camera index other than the main one where two or
    ''' more exist. It then chooses a video mode and a default resolution no larger in area than
    ''' 640*480, and opens the camera with OpenCamera2. With no cameras it only disables the open
    ''' checkbox.
    ''' </summary>
    Public Sub CheckAndOpenSecCam()
        ComboBox副摄像头.Items.Clear()
        Dim count As Integer = CAMAPI_CameraCount()
        If count > 0 Then
            CheckBox打开副摄像头.Enabled = True
            Dim i, j As Integer
            Dim str As String
            ' The array has 2049 bytes, index 0 to 2048, and 2048 is passed as the size the call
            ' may fill.
            Dim byName(2048) As Byte
            For i = 0 To count - 1
                CAMAPI_CameraName(i, byName, 2048)
                str = ""
                ' Decodes the raw name bytes as GB2312.
                str = System.Text.Encoding.GetEncoding("gb2312").GetString(byName)
                ' Items are added in camera-index order, so an item index equals the camera index;
                ' later code stores SelectedIndex directly as mySecCam.id.
                ComboBox副摄像头.Items.Add(str)
            Next
            ' Keeps the second-camera combo handlers from reacting while the lists and indexes are
            ' set here. They are turned back on after the open, or before the return when the
            ' open fails.
            iscomboboxchang2 = False
            If count > 1 Then
                ' With two or more cameras the second one takes index 1 when the main camera is 0
                ' and index 0 otherwise, so the two start on different devices. Example: main id 2
                ' gives second id 0.
                If myMainCam.id = 0 Then
                    ComboBox副摄像头.SelectedIndex = 1
                    mySecCam.id = ComboBox副摄像头.SelectedIndex
                Else
                    ComboBox副摄像头.SelectedIndex = 0
                    mySecCam.id = ComboBox副摄像头.SelectedIndex
                End If
            ElseIf count = 1 Then
                ComboBox副摄像头.SelectedIndex = 0
                mySecCam.id = ComboBox副摄像头.SelectedIndex
            End If
            If mySecCam.id < 0 Then
                mySecCam.id = 0
                ComboBox副摄像头.SelectedIndex = 0
            End If
            mySecCam.supportMode = GetCamFormat(mySecCam.id)
            ' mode is the format code passed to the resolution queries. It stays 1, and videoMode
            ' keeps its previous value, when supportMode is outside 1 to 7, for example 0 when no
            ' formats are reported.
            Dim mode As Integer = 1
            ' Odd values include format 1 and choose it with videoMode 1; 2 and 6 choose format 2
            ' and 4 chooses format 4, both with videoMode 0. Example: a camera reporting formats 1
            ' and 2 gives 3, so format 1 is used.
            Select Case mySecCam.supportMode
                Case 1
                    mySecCam.videoMode = 1
                    mode = 1
                Case 2
                    mySecCam.videoMode = 0
                    mode = 2
                Case 3
                    mySecCam.videoMode = 1
                    mode = 1
                Case 4
                    mySecCam.videoMode = 0
                    mode = 4
                Case 5
                    mySecCam.videoMode = 1
                    mode = 1
                Case 6
                    mySecCam.videoMode = 0
                    mode = 2
                Case 7
                    mySecCam.videoMode = 1
                    mode = 1
            End Select
            sImgWidth = GetCamPixWidths(mySecCam.id, mode)
            sImgHeight = GetCamPixHeights(mySecCam.id, mode)
            ' An empty list means no entry exists for the chosen format; the sub returns before
            ' the resolution combo is rebuilt or anything is opened.
            If sImgWidth Is Nothing OrElse sImgWidth.Length = 0 Then
                Exit Sub
            End If
            ComboBox副头分辨率.Items.Clear()
            For i = 0 To sImgWidth.Length - 1
                ComboBox副头分辨率.Items.Add(CStr(sImgWidth(i)) + "*" + CStr(sImgHeight(i)))
            Next
            j = 0
            ' Picks the first listed size whose area is at most 320*240*4 = 307200. Example:
            ' 1280*720 (921600) then 640*480 (307200) gives j = 1; if none fits, j stays 0 and the
            ' first size is used.
            For i = 0 To sImgWidth.Length - 1
                If sImgWidth(i) * sImgHeight(i) <= 320 * 240 * 4 Then
                    j = i
                    Exit For
                End If
            Next
            mySecCam.width = sImgWidth(j)
            mySecCam.height = sImgHeight(j)
            ' Set while iscomboboxchang2 is False, so the resolution handler does not start
            ' Timer3切换 for this selection.
            ComboBox副头分辨率.SelectedIndex = j
            Dim rel As Integer
            Try
                ' A return of 0 means success and any other value takes the failure path. An
                ' exception is swallowed and falls through to re-enable the combo handlers with
                ' isOpenSecCam unchanged.
                rel = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)
                If rel = 0 Then
                    isOpenSecCam = True
                Else
                    iscomboboxchang2 = True
                    ' Unchecking fires CheckBox打开副摄像头_CheckedChanged, whose unchecked branch
                    ' clears both second-camera combos.
                    CheckBox打开副摄像头.Checked = False
                    MsgBox("打开副头失败!")
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            iscomboboxchang2 = True
        Else
            CheckBox打开副摄像头.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Opening needs at least two cameras. With fewer, the box is unchecked again, which re-enters
    ''' this handler through its unchecked branch. Unchecking clears both lists and calls
    ''' CloseCamera2 only when the second camera is open.
    ''' </summary>
    Private Sub CheckBox打开副摄像头_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox打开副摄像头.CheckedChanged
        If CheckBox打开副摄像头.Checked = True Then
            Dim count As Integer = CAMAPI_CameraCount()
            If count > 1 Then
                CheckAndOpenSecCam()
                ' A camera that failed to open has unchecked the box again and hidden the overlay.
                If Not CheckBox打开副摄像头.Checked Then Exit Sub
                ' A saved coordinate of 0 counts as unset, so if either one is 0 the box is placed
                ' at Panel11's top-left corner.
                If (Config.secCamLeft = 0) Or (Config.secCamTop = 0) Then
                    Panel10.Top = Panel11.Top
                    Panel10.Left = Panel11.Left
                Else
                    Panel10.Top = Config.secCamTop
                    Panel10.Left = Config.secCamLeft
                End If
                ' Takes the larger of the two main-image-to-panel ratios, the factor that fits the
                ' main frame into Panel11. The second frame is shrunk by the same factor, so the
                ' box keeps its size relative to the main image. Example: main 1600*1200 in an
                ' 800*500 panel gives 2.4 and 2, so 2.4; a 640*480 second frame becomes 267*200.
                Dim heightRate As Double = myMainCam.height / Panel11.Height
                Dim widthRate As Double = myMainCam.width / Panel11.Width
                If heightRate < widthRate Then
                    heightRate = widthRate
                End If
                Panel10.Width = CInt(mySecCam.width / heightRate)
                Panel10.Height = CInt(mySecCam.height / heightRate)
                Panel10.Visible = True
            Else
                CheckBox打开副摄像头.Checked = False
            End If
        Else
            ComboBox副摄像头.Items.Clear()
            ComboBox副头分辨率.Items.Clear()
            If isOpenSecCam = True Then
                CloseCamera2()
            End If
            isOpenSecCam = False
            Panel10.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the press point in panel coordinates. MouseMove shifts the box by the cursor's offset
    ''' from this point, and because the box follows the cursor the point stays under it.
    ''' </summary>
    Private Sub Panel10_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel10.MouseDown
        If e.Button = MouseButtons.Left Then
            pIsDown = True
            Lx = e.X
            Ly = e.Y
        End If
    End Sub

    Private Sub Panel10_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel10.MouseMove
        If e.Button = MouseButtons.Left And pIsDown Then
            Dim left As Integer
            Dim top As Integer
            Panel10.Top = Panel10.Top + (e.Y - Ly)
            Panel10.Left = Panel10.Left + (e.X - Lx)
            ' A negative 图片起始X or 图片起始Y becomes a positive left or top margin. The first clamp on
            ' each axis keeps the box's far edge from ending before Panel11's edge plus that
            ' margin.
            If 图片起始X < 0 Then
                left = 0 - 图片起始X
            Else
                left = 0
            End If
            If 图片起始Y < 0 Then
                top = 0 - 图片起始Y
            Else
                top = 0
            End If

            If Panel10.Top + Panel10.Height < Panel11.Top + top Then
                Panel10.Top = Panel11.Top + top
            End If
            ' The clamps run in order and the last one wins, so a box taller than Panel11 ends up
            ' aligned to Panel11's bottom. Example: Panel11 top 0 and height 500, a box 200 high
            ' at top 380 moves to top 300.
            If Panel10.Top < Panel11.Top Then
                Panel10.Top = Panel11.Top
            End If
            If Panel10.Top + Panel10.Height > Panel11.Top + Panel11.Height Then
                Panel10.Top = Panel11.Top + Panel11.Height - Panel10.Height
            End If

            If Panel10.Left + Panel10.Width < Panel11.Left + left Then
                Panel10.Left = Panel11.Left + left
            End If
            If Panel10.Left < Panel11.Left Then
                Panel10.Left = Panel11.Left
            End If
            If Panel10.Left + Panel10.Width > Panel11.Left + Panel11.Width Then
                Panel10.Left = Panel11.Left + Panel11.Width - Panel10.Width
            End If
            ' Saved on every move, so CheckBox打开副摄像头_CheckedChanged reopens the box at the last
            ' position.
            Config.secCamTop = Panel10.Top
            Config.secCamLeft = Panel10.Left
        End If
    End Sub

    Private Sub Panel10_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel10.MouseUp
        If e.Button = MouseButtons.Left Then
            pIsDown = False
        End If
    End Sub
    Dim isGetSecBmp As Boolean
    ''' <summary>
    ''' Calls CAM_showDLGB only while a second camera is open.
    ''' </summary>
    Private Sub Button副头设置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button副头设置.Click
        If isOpenSecCam = True Then
            CAM_showDLGB()
        End If
    End Sub

    ''' <summary>
    ''' Nothing is saved here. When the naming rule is valid and the second camera is open, this
    ''' only sets isGetSecBmp to request a capture.
    ''' </summary>
    Private Sub Button副头拍照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button副头拍照.Click
        If CheckNameRule() = False Then
            MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            Exit Sub
        End If
        If isOpenSecCam = True Then
            isGetSecBmp = True
        End If
    End Sub
    Dim JoinInMainCam As Boolean
    ''' <summary>
    ''' Turning merge on records JoinInMainCam and, when the main camera is open, calls
    ''' SuitableSize. It then applies the same edge clamps as Panel10_MouseMove so the box sits
    ''' inside Panel11. The clamped position is not written to Config here.
    ''' </summary>
    Private Sub CheckBox与主画合并_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox与主画合并.CheckedChanged

        If CheckBox与主画合并.Checked = True Then
            JoinInMainCam = True
            If (isOpenMainCam = True) Then
                SuitableSize()
            End If
            Dim left As Integer
            Dim top As Integer
            If 图片起始X < 0 Then
                left = 0 - 图片起始X
            Else
                left = 0
            End If
            If 图片起始Y < 0 Then
                top = 0 - 图片起始Y
            Else
                top = 0
            End If

            If Panel10.Top + Panel10.Height < Panel11.Top + top Then
                Panel10.Top = Panel11.Top + top
            End If
            If Panel10.Top < Panel11.Top Then
                Panel10.Top = Panel11.Top
            End If
            If Panel10.Top + Panel10.Height > Panel11.Top + Panel11.Height Then
                Panel10.Top = Panel11.Top + Panel11.Height - Panel10.Height
            End If

            If Panel10.Left + Panel10.Width < Panel11.Left + left Then
                Panel10.Left = Panel11.Left + left
            End If
            If Panel10.Left < Panel11.Left Then
                Panel10.Left = Panel11.Left
            End If
            If Panel10.Left + Panel10.Width > Panel11.Left + Panel11.Width Then
                Panel10.Left = Panel11.Left + Panel11.Width - Panel10.Width
            End If
        Else
            JoinInMainCam = False
        End If
    End Sub
    ''' <summary>
    ''' Saves one second-camera frame. It takes secIMG as is, or secBuf converted in place to 8-bit
    ''' gray or black and white. It then applies the watermark, builds a name from the naming
    ''' settings and runs the multi-page PDF step. Finally it either disposes the frame or saves it
    ''' as a file and adds a thumbnail to ListView1.
    ''' </summary>
    Private Sub 副头拍照()
        Dim bmp As Bitmap = secIMG
        If ComboBox颜色格式.SelectedIndex = 1 Then
            ' Converts secBuf in place, so the buffer no longer holds the color frame after this
            ' call.
            toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
            ' The stride passed is the width, one byte per pixel, and GDI+ requires a stride that
            ' is a multiple of four. The pixels are read from secBuf through getptr; the wrapper
            ' is disposed after cloning and only the clone is kept.
            Dim bmp256 As New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
            bmp256.Palette = GetPalette()
            bmp = CType(bmp256.Clone, Bitmap)
            bmp256.Dispose()
        ElseIf ComboBox颜色格式.SelectedIndex = 2 Then
            toGray8Bit(secBuf, mySecCam.width, mySecCam.height)

            ' The Otsu threshold is computed over the full frame rectangle (0, 0, width, height)
            ' of the gray buffer, then used to turn every pixel black or white.
            Dim thresh As Integer = otsu(secBuf, mySecCam.width, mySecCam.height, 0, 0, mySecCam.width, mySecCam.height)

            toBlackWhite8Bit(secBuf, mySecCam.width, mySecCam.height, thresh)

            Dim bmp1 As New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
            bmp1.Palette = GetPalette()
            bmp = CType(bmp1.Clone, Bitmap)
            bmp1.Dispose()

        End If
        If myMainCam.isWaterMark = True Then
            bmp = ConfigWaterMark(bmp)
        End If
        Dim str As String = GetSuffix()
        Dim strdest As String = ""
        Dim picstr As String = ""
        ' 命名方式 1 joins 命名规则 and the GetSuffix value with an underscore, or uses the suffix alone
        ' when the rule is empty. 2 and 3 use a 14-digit timestamp to the second, and 4 asks
        ' through InputFileName. Any other value leaves picstr empty.
        If Config.命名方式 = 1 Then
            If Config.命名规则 = "" Then
                picstr = str
            Else
                picstr = Config.命名规则 + "_" + str
            End If
        ElseIf Config.命名方式 = 2 Then
            picstr = Format(Now, "yyyyMMddHHmmss")
        ElseIf Config.命名方式 = 3 Then
            picstr = Format(Now, "yyyyMMddHHmmss")
        ElseIf Config.命名方式 = 4 Then
            ' The name dialog is skipped while WiseShoot or TimingShot is visible, and the current
            ' FileNameStr is then used. An empty name falls back to the timestamp.
            If WiseShoot.Visible = False And TimingShot.Visible = False Then
                InputFileName.ShowDialog()
            End If
            picstr = InputFileName.FileNameStr
            If picstr = "" Then
                picstr = Format(Now, "yyyyMMddHHmmss")
            End If
        End If
        If Not bmp Is Nothing Then
            ' Resolution is set to 140 before multiPDFpPro; a saved file gets h_dpi instead.
            bmp.SetResolution(140, 140)
        End If

        multiPDFpPro(picstr, bmp)
        ' With 保留素材 unchecked and multiPDFCombine set, the frame goes only to multiPDFpPro, and no
        ' separate file or thumbnail is made.
        If ((CheckBox保留素材.Checked = False) And (multiPDFCombine = True)) Then
            bmp.Dispose()
            CAM1_img.Dispose()
        Else
            ' Mapping from index to type: 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif. PDF output
            ' goes through 导出PDF函数 and PdfEncrypt instead of Bitmap.Save.
            If ComboBox文件类型.SelectedIndex = 1 Then
                Dim type As String = ".jpg"
                picstr = picstr + type
                strdest = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + picstr
                bmp.SetResolution(h_dpi, h_dpi)
                bmp.Save(strdest, ImageFormat.Jpeg)
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                Dim type As String = ".bmp"
                picstr = picstr + type
                strdest = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + picstr
                bmp.SetResolution(h_dpi, h_dpi)
                bmp.Save(strdest, ImageFormat.Bmp)
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                Dim type As String = ".tif"
                picstr = picstr + type
                strdest = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + picstr
                bmp.SetResolution(h_dpi, h_dpi)
                bmp.Save(strdest, ImageFormat.Tiff)
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                Dim type As String = ".pdf"
                picstr = picstr + type
                strdest = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + picstr
                导出PDF函数(strdest, bmp)
                PdfEncrypt(strdest)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                Dim type As String = ".png"
                picstr = picstr + type
                strdest = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + picstr
                bmp.SetResolution(h_dpi, h_dpi)
                bmp.Save(strdest, ImageFormat.Png)
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                Dim type As String = ".gif"
                picstr = picstr + type
                strdest = TextBox文件目录.Text + IO.Path.DirectorySeparatorChar + picstr
                bmp.SetResolution(h_dpi, h_dpi)
                bmp.Save(strdest, ImageFormat.Gif)
            End If
            Try
                ' Each thumbnail is appended to ImageList1, and the new item uses the previous
                ' item count as its image index, so the two lists must grow together. Name holds
                ' the full path and the text holds the file name. Errors here are ignored, which
                ' also skips UpdateSuffix.
                Dim pp As Bitmap = GenThumbnail(bmp)
                Me.ImageList1.Images.Add(pp)
                Me.ListView1.Items.Add(picstr, Me.ListView1.Items.Count)
                Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = strdest
                Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()
                UpdateSuffix()
            Catch ex As Exception
            End Try
            bmp.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Tick counter for Timer3切换; it runs 1, 2, 3 and is reset to 0 when the timer stops.
    ''' </summary>
    Dim changcount2 As Integer
    ''' <summary>
    ''' Restarts the second camera across three ticks. Tick one closes it, tick two reopens it at
    ''' mySecCam's size and resizes Panel10, and tick three stops the timer. On a failed reopen the
    ''' first size of at most 307200 pixels is tried instead, the combo is set to it and that tick's
    ''' repaint is skipped.
    ''' </summary>
    Private Sub Timer3切换_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3切换.Tick
        changcount2 = changcount2 + 1
        If changcount2 = 1 Then
            CloseCamera2()
        ElseIf changcount2 = 2 Then
            Dim rel As Integer
            Try
                rel = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)
                If rel = 0 Then
                    isOpenSecCam = True
                    ' Uses the same scale as CheckBox打开副摄像头_CheckedChanged, so the box matches the
                    ' new second-camera size.
                    Dim heightRate As Double = myMainCam.height / Panel11.Height
                    Dim widthRate As Double = myMainCam.width / Panel11.Width
                    If heightRate < widthRate Then
                        heightRate = widthRate
                    End If
                    Panel10.Width = CInt(mySecCam.width / heightRate)
                    Panel10.Height = CInt(mySecCam.height / heightRate)
                Else
                    Dim j As Integer = 0
                    Dim i As Integer
                    For i = 0 To sImgWidth.Length - 1
                        If sImgWidth(i) * sImgHeight(i) <= 320 * 240 * 4 Then
                            j = i
                            Exit For
                        End If
                    Next
                    mySecCam.width = sImgWidth(j)
                    mySecCam.height = sImgHeight(j)
                    rel = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)
                    ' With iscomboboxchang2 True this assignment can re-run the resolution
                    ' handler, which reads the size back from the arrays at j. The timer is still
                    ' running and stops on the next tick.
                    ComboBox副头分辨率.SelectedIndex = j
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        ElseIf changcount2 = 3 Then
            Timer3切换.Enabled = False
            changcount2 = 0
        End If
        Panel10.Invalidate()
    End Sub
    ''' <summary>
    ''' Reloads the format and resolution list for mySecCam.id and selects the default size of at
    ''' most 307200 pixels, without reopening the camera. Setting SelectedIndex lets
    ''' ComboBox副头分辨率_SelectedIndexChanged start Timer3切换 when the flag and checkbox allow it.
    ''' </summary>
    Public Sub changeSecCam()
        Dim i, j As Integer
        mySecCam.supportMode = GetCamFormat(mySecCam.id)
        Dim mode As Integer = 1
        Select Case mySecCam.supportMode
            Case 1
                mySecCam.videoMode = 1
                mode = 1
            Case 2
                mySecCam.videoMode = 0
                mode = 2
            Case 3
                mySecCam.videoMode = 1
                mode = 1
            Case 4
                mySecCam.videoMode = 0
                mode = 4
            Case 5
                mySecCam.videoMode = 1
                mode = 1
            Case 6
                mySecCam.videoMode = 0
                mode = 2
            Case 7
                mySecCam.videoMode = 1
                mode = 1
        End Select
        sImgWidth = GetCamPixWidths(mySecCam.id, mode)
        sImgHeight = GetCamPixHeights(mySecCam.id, mode)
        If sImgWidth Is Nothing OrElse sImgWidth.Length = 0 Then
            Exit Sub
        End If
        mySecCam.width = sImgWidth(0)
        mySecCam.height = sImgHeight(0)
        ComboBox副头分辨率.Items.Clear()
        For i = 0 To sImgWidth.Length - 1
            ComboBox副头分辨率.Items.Add(CStr(sImgWidth(i)) + "*" + CStr(sImgHeight(i)))
        Next
        j = 0
        For i = 0 To sImgWidth.Length - 1
            If sImgWidth(i) * sImgHeight(i) <= 320 * 240 * 4 Then
                j = i
                Exit For
            End If
        Next
        mySecCam.width = sImgWidth(j)
        mySecCam.height = sImgHeight(j)
        ComboBox副头分辨率.SelectedIndex = j
    End Sub
    ''' <summary>
    ''' Ignored while iscomboboxchang2 is False. A camera already chosen as main is refused by
    ''' restoring the index to mySecCam.id, which raises this handler again with the old index.
    ''' Otherwise the index becomes the new id and changeSecCam refreshes its resolutions.
    ''' </summary>
    Private Sub ComboBox副摄像头_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox副摄像头.SelectedIndexChanged
        If iscomboboxchang2 Then
            If CheckBox打开副摄像头.Checked Then
                If ComboBox副摄像头.SelectedIndex = ComboBox主摄像头.SelectedIndex Then
                    ComboBox副摄像头.SelectedIndex = mySecCam.id
                    Exit Sub
                End If
                mySecCam.id = ComboBox副摄像头.SelectedIndex
                changeSecCam()
            Else
                If ComboBox副摄像头.SelectedIndex = ComboBox主摄像头.SelectedIndex Then
                    ComboBox副摄像头.SelectedIndex = mySecCam.id
                    Exit Sub
                End If
                mySecCam.id = ComboBox副摄像头.SelectedIndex
                changeSecCam()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless the handlers are enabled and the second-camera box is checked. Otherwise
    ''' it stores the size for the new index and starts Timer3切换, which applies it.
    ''' </summary>
    Private Sub ComboBox副头分辨率_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox副头分辨率.SelectedIndexChanged
        If iscomboboxchang2 = False Then Exit Sub
        If CheckBox打开副摄像头.Checked = True Then
            Timer3切换.Enabled = True
            ' sImgHeight and sImgWidth share the combo's item index because all three were filled
            ' from the same format list.
            mySecCam.height = sImgHeight(ComboBox副头分辨率.SelectedIndex)
            mySecCam.width = sImgWidth(ComboBox副头分辨率.SelectedIndex)
        End If
    End Sub
    ''' <summary>
    ''' Tick counter for Timer2切换; it runs 1, 2, 3 and is reset to 0 when the timer stops.
    ''' </summary>
    Dim changcount As Integer
    ''' <summary>
    ''' Restarts the main camera over three ticks: close, reopen with myMainCam's settings, then
    ''' stop and reset. A successful open sets isOpenMainCam and FilePropertie.isOpen and calls
    ''' SuitableSize; a failed one clears isChangeMainCam and isChangePix. An exception leaves the
    ''' flags as they were.
    ''' </summary>
    Private Sub Timer2切换_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2切换.Tick
        changcount = changcount + 1
        If changcount = 1 Then
            CloseCamera()
        ElseIf changcount = 2 Then
            Dim rel As Integer
            Try
                rel = OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height)
                If rel = 0 Then
                    isOpenMainCam = True
                    FilePropertie.isOpen = True
                    SuitableSize()
                Else
                    isChangeMainCam = False
                    isChangePix = False
                End If
            Catch ex As Exception
            End Try
        ElseIf changcount = 3 Then
            Timer2切换.Enabled = False
            changcount = 0
        End If
    End Sub
    ''' <summary>
    ''' Takes the main camera from ComboBox主摄像头 and picks its format the same way as for the second
    ''' camera. It sets the widest listed size as both maximum and current size, then rebuilds the
    ''' resolution combo. The SelectedIndex assignment leads to ComboBox主头分辨率_SelectedIndexChanged,
    ''' which applies the size.
    ''' </summary>
    Public Sub CheckPix_ChangeMainCam()
        Dim i, j, count As Integer
        count = CAMAPI_CameraCount()
        If count > 0 Then
            myMainCam.id = ComboBox主摄像头.SelectedIndex
            myMainCam.supportMode = GetCamFormat(myMainCam.id)
            Dim mode As Integer = 1
            Select Case myMainCam.supportMode
                Case 1
                    myMainCam.videoMode = 1
                    mode = 1
                Case 2
                    myMainCam.videoMode = 0
                    mode = 2
                Case 3
                    myMainCam.videoMode = 1
                    mode = 1
                Case 4
                    myMainCam.videoMode = 0
                    mode = 4
                Case 5
                    myMainCam.videoMode = 1
                    mode = 1
                Case 6
                    myMainCam.videoMode = 0
                    mode = 2
                Case 7
                    myMainCam.videoMode = 1
                    mode = 1
            End Select
            mImgWidth = GetCamPixWidths(myMainCam.id, mode)
            mImgHeight = GetCamPixHeights(myMainCam.id, mode)
            If mImgWidth Is Nothing Then
                Exit Sub
            End If
            ' Finds the first entry with the largest width; heights are not compared. Example:
            ' widths 640, 1600, 1280 give j = 1.
            Dim iMax As Integer = mImgWidth(0)
            j = 0
            For i = 0 To mImgWidth.Length - 1
                If iMax < mImgWidth(i) Then
                    iMax = mImgWidth(i)
                    j = i
                End If
            Next
            myMainCam.maxWidth = mImgWidth(j)
            myMainCam.maxHeight = mImgHeight(j)
            myMainCam.width = myMainCam.maxWidth
            myMainCam.height = myMainCam.maxHeight
            ComboBox主头分辨率.Items.Clear()
            ' For a maximum width of 3264 or 1600, an extra entry is placed first and selected, so
            ' every later item index is one above its array index.
            ' ComboBox主头分辨率_SelectedIndexChanged subtracts one for these cameras and maps index 0
            ' to 3264*2448 or 1600*1200.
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
                ComboBox主头分辨率.SelectedIndex = j
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs 打开主摄像头 on the form's UI thread through Control.Invoke and waits for it, so it can be
    ''' called from another thread.
    ''' </summary>
    Public Sub 委托打开主摄像头()
        Me.Invoke(New System.EventHandler(AddressOf 打开主摄像头))
    End Sub
    ''' <summary>
    ''' Opens the main camera with myMainCam's current settings, handling success and failure the
    ''' same way as the second tick of Timer2切换_Tick.
    ''' </summary>
    Public Sub 打开主摄像头(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rel As Integer
        Try
            rel = OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height)
            If rel = 0 Then
                isOpenMainCam = True
                FilePropertie.isOpen = True
                SuitableSize()
            Else
                isChangeMainCam = False
                isChangePix = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' While isComboboxchange1 is set and a second camera is open, the main list refuses the second
    ''' camera's index by restoring myMainCam.id, and an unchanged index does nothing. Otherwise
    ''' CheckPix_ChangeMainCam reloads the resolutions. Panel2 gets focus except on those early
    ''' exits.
    ''' </summary>
    Private Sub ComboBox主摄像头_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox主摄像头.SelectedIndexChanged
        If isComboboxchange1 Then
            If isOpenSecCam = True Then
                If ComboBox主摄像头.SelectedIndex = ComboBox副摄像头.SelectedIndex Then
                    ComboBox主摄像头.SelectedIndex = myMainCam.id
                    Exit Sub
                End If
                If ComboBox主摄像头.SelectedIndex = myMainCam.id Then
                    Exit Sub
                End If
                CheckPix_ChangeMainCam()
            Else
                CheckPix_ChangeMainCam()
            End If
        End If
        Panel2.Focus()
    End Sub

    ''' <summary>
    ''' Maps the selected item to myMainCam's size and stores it as "width*height" in
    ''' Config.ResolutionStr. It starts Timer2切换 to reopen the camera when isComboboxchange1 is set,
    ''' then resizes and repositions Panel10 for the new main-image scale.
    ''' </summary>
    Private Sub ComboBox主头分辨率_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox主头分辨率.SelectedIndexChanged
        pSelecteIndex = ComboBox主头分辨率.SelectedIndex
        If myMainCam.maxWidth = 3264 Then
            If ComboBox主头分辨率.SelectedIndex = 0 Then
                myMainCam.width = 3264
                myMainCam.height = 2448
            Else
                myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex - 1)
                myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex - 1)
            End If
        ElseIf myMainCam.maxWidth = 1600 Then
            If ComboBox主头分辨率.SelectedIndex = 0 Then
                myMainCam.width = 1600
                myMainCam.height = 1200
            Else
                myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex - 1)
                myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex - 1)
            End If
        Else
            myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex)
            myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex)
        End If
        Config.ResolutionStr = CStr(myMainCam.width) + "*" + CStr(myMainCam.height)

        If ((myMainCam.width * myMainCam.height) <= (400 * 800)) Then
            裁边间隔 = 4
        Else
            裁边间隔 = 4
        End If

        If isComboboxchange1 Then
            Timer2切换.Enabled = True
        End If
        ' goflag2 is False while Panel10 is resized and is set back to True afterwards.
        goflag2 = False
        '''''''''''''''副头
        Dim heightRate As Double = myMainCam.height / Panel11.Height
        Dim widthRate As Double = myMainCam.width / Panel11.Width
        If heightRate < widthRate Then
            heightRate = widthRate
        End If
        Panel10.Width = CInt(mySecCam.width / heightRate)
        Panel10.Height = CInt(mySecCam.height / heightRate)
        ' A box as wide or as tall as Panel11 is cut to 10 pixels less, and the other side is
        ' recomputed from the second camera's aspect ratio. Example: in an 800*500 panel, a
        ' 640*480 feed scaled to 820*615 becomes 790*592 (CInt rounds 592.5 to even), then 653*490
        ' after the height check.
        If Panel10.Width >= Panel11.Width Then
            Panel10.Width = Panel11.Width - 10
            Panel10.Height = CInt(Panel10.Width * mySecCam.height / mySecCam.width)
        End If
        If Panel10.Height >= Panel11.Height Then
            Panel10.Height = Panel11.Height - 10
            Panel10.Width = CInt(Panel10.Height * mySecCam.width / mySecCam.height)
        End If
        ' The saved position, and Panel10 with it, moves only when the box's right or bottom edge
        ' would pass Panel11's edge.
        If Config.secCamLeft + Panel10.Width > Panel11.Left + Panel11.Width Then
            Config.secCamLeft = Panel11.Left + Panel11.Width - Panel10.Width
            Panel10.Left = Config.secCamLeft
        End If
        If Config.secCamTop + Panel10.Height > Panel11.Top + Panel11.Height Then
            Config.secCamTop = Panel11.Top + Panel11.Height - Panel10.Height
            Panel10.Top = Config.secCamTop
        End If
        goflag2 = True
        Panel2.Focus()
    End Sub

    ''' <summary>
    ''' Keeps myMainCam.isJiuPian and Config.是否纠偏 equal to the checkbox, and enables RadioButton单图
    ''' and RadioButton多图 only while it is checked.
    ''' </summary>
    Private Sub CheckBox自动纠偏_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox自动纠偏.CheckedChanged
        If CheckBox自动纠偏.Checked Then
            myMainCam.isJiuPian = True
            Config.是否纠偏 = True
            RadioButton单图.Enabled = True
            RadioButton多图.Enabled = True
        Else
            myMainCam.isJiuPian = False
            Config.是否纠偏 = False
            RadioButton单图.Enabled = False
            RadioButton多图.Enabled = False
        End If
    End Sub

    Private Sub TrackBar图像质量_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar图像质量.Scroll
        ' Stores the slider value in Config.图像质量 and shows it with a percent sign.
        Config.图像质量 = TrackBar图像质量.Value
        Label图像质量.Text = CStr(TrackBar图像质量.Value) + "%"

    End Sub

    ''' <summary>
    ''' bm_All takes Panel11's size at the time of the call, so this should run after Panel11 is
    ''' laid out. gr_All and grSrc both draw into bm_All, while grDest draws straight onto Panel11's
    ''' window handle.
    ''' </summary>
    Private Sub CamControl_Load()
        放大倍数 = 10
        bm_All = New Bitmap(Panel11.Width, Panel11.Height)
        gr_All = Graphics.FromImage(bm_All)
        grDest = Graphics.FromHwnd(Panel11.Handle)
        grSrc = Graphics.FromImage(bm_All)
    End Sub
    '判断摄像头的数量
    Private Function GetCamCount() As Integer
        ' Returns CAM_GetDevCount's value unchanged.
        Dim count As Integer
        count = CAM_GetDevCount()
        Return count

    End Function
    '判断摄像头支持的视频模式
    '1：纯YUV，2：纯JPEG，3：两者都支持
    Private Function GetCamFormat(ByVal id As Integer) As Integer
        ' CAM_EnumFormat fills formatColorCount with one group of three integers per entry, format
        ' code first and width second, and returns the entry count. The 1024-element buffer holds
        ' at most 341 such groups.
        Dim formatCount As Integer
        Dim colorBytes(1023) As Byte
        Dim formatColorCount(1023) As Integer
        formatCount = CAM_EnumFormat(id, formatColorCount, colorBytes)
        Dim supportMode As Integer = 0

        Dim format As Integer = 0
        Dim i As Integer
        ' Adds a format code each time it differs from the previous entry's code. Example: entries
        ' with codes 1, 1, 2, 2 give 1 + 2 = 3, and no entries give 0.
        For i = 0 To (formatCount * 3 - 1) Step 3
            If formatColorCount(i) <> format Then
                supportMode += formatColorCount(i)
                format = formatColorCount(i)
            End If
        Next
        Return supportMode
    End Function
    ''' <summary>
    ''' Returns the widths of all entries with the given format code in enumeration order, using one
    ''' pass to count and a second to fill.
    ''' </summary>
    Private Function GetCamPixWidths(ByVal id As Integer, ByVal format As Integer) As Integer()
        Dim formatCount, i As Integer
        Dim colorBytes(1023) As Byte
        Dim formatColorCount(1023) As Integer
        formatCount = CAM_EnumFormat(id, formatColorCount, colorBytes)
        Dim size As Integer = 0
        For i = 0 To (formatCount * 3 - 1) Step 3
            If formatColorCount(i) = format Then
                size += 1
            End If
        Next
        ' With no matching entry size is 0, and the array is declared with upper bound -1, an
        ' empty array that callers test with Length = 0.
        Dim pixWidths(size - 1) As Integer
        Dim k As Integer = 0
        For i = 0 To (formatCount * 3 - 1) Step 3
            If formatColorCount(i) = format Then
                pixWidths(k) = formatColorCount(i + 1)
                k += 1
            End If
        Next
        Return pixWidths

    End Function
End Class

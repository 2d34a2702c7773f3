' Turns the main camera's current frame into saved pictures. 拍照 converts the shared mainBuf to
' grey, black-and-white or colour according to ComboBox颜色格式 and builds CAM1_img from it. It can
' paste the second camera's picture onto that image, then hands control to 纠偏拍照 when Config.是否纠偏
' is set, or to followUpPro otherwise. followUpPro names the image, sets its DPI, writes it in the
' format chosen in ComboBox文件类型 and lists a thumbnail. 纠偏拍照 cuts up to five regions out of
' CAM1_img, straightens each by 角度 and saves each the same way.
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only while the main camera is open. Index 1 of ComboBox颜色格式 gives grey, index 2
    ''' black-and-white, and any other index colour. In each mode the frame size depends on
    ''' myMainCam.maxWidth, on whether resolution index 0 is chosen without 是否纠偏, and on RoateCount;
    ''' otherwise it falls back to 图片宽度 by 图片高度.
    ''' </summary>
    Private Sub 拍照()
        If (isOpenMainCam = True) Then
            If (ComboBox颜色格式.SelectedIndex = 1) Then
                Dim bmp_tmp As Bitmap = Nothing
                If (myMainCam.maxWidth = 3264) Then
                    If ((ComboBox主头分辨率.SelectedIndex = 0) And (Config.是否纠偏 = False)) Then
                        ' An even RoateCount keeps the frame landscape and an odd one swaps the
                        ' sides: with maxWidth 3264 that is 3672 by 2856 for 0 or 2, and 2856 by
                        ' 3672 for 1 or 3.
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            toGray8Bit(mainBuf, 3672, 2856)
                            ' The Bitmap is laid over mainBuf with a stride equal to the width,
                            ' one byte per grey pixel. GDI+ needs the stride to be a multiple of
                            ' 4, which 3672, 2856, 2000 and 1600 are, so 图片宽度 must be one too on
                            ' the fallback paths.
                            bmp_tmp = New Bitmap(3672, 2856, 3672, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                        If (RoateCount = 1) Or (RoateCount = 3) Then
                            toGray8Bit(mainBuf, 2856, 3672)
                            bmp_tmp = New Bitmap(2856, 3672, 2856, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                    Else
                        ' Other resolution choices, and any capture with 是否纠偏 set, use the current
                        ' 图片宽度 and 图片高度.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp_tmp = New Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                ElseIf (myMainCam.maxWidth = 1600) Then
                    If ((ComboBox主头分辨率.SelectedIndex = 0) And (Config.是否纠偏 = False)) Then
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            ' For maxWidth 1600 the sizes are 2000 by 1600 for an even RoateCount
                            ' and 1600 by 2000 for an odd one.
                            toGray8Bit(mainBuf, 2000, 1600)
                            bmp_tmp = New Bitmap(2000, 1600, 2000, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                        If (RoateCount = 1) Or (RoateCount = 3) Then
                            toGray8Bit(mainBuf, 1600, 2000)
                            bmp_tmp = New Bitmap(1600, 2000, 1600, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                    Else
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp_tmp = New Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                Else
                    toGray8Bit(mainBuf, 图片宽度, 图片高度)
                    bmp_tmp = New Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                End If
                ' An 8bpp indexed bitmap needs a palette to map its byte values to colours, so
                ' GetPalette supplies one before the clone is taken.
                bmp_tmp.Palette = GetPalette()
                ' CAM1_img keeps a clone, so the bitmap laid over mainBuf can be disposed at once.
                CAM1_img = CType(bmp_tmp.Clone(), Bitmap)
                bmp_tmp.Dispose()
                ' In the grey and black-and-white modes the picture comes from mainBuf, so GetBmp
                ' is no longer needed and is released.
                If GetBmp IsNot Nothing Then
                    GetBmp.Dispose()
                End If
            ElseIf (ComboBox颜色格式.SelectedIndex = 2) Then
                Dim bmp_tmp As Bitmap = Nothing
                If (myMainCam.maxWidth = 3264) Then
                    If ((ComboBox主头分辨率.SelectedIndex = 0) And (Config.是否纠偏 = False)) Then
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            toGray8Bit(mainBuf, 3672, 2856)
                            ' otsu picks one threshold for the whole frame, the rectangle from 0,0
                            ' to full width and height. It works on the grey bytes toGray8Bit has
                            ' just written, and toBlackWhite8Bit then rewrites mainBuf in place
                            ' with that threshold.
                            Dim iThreshold As Integer = otsu(mainBuf, 3672, 2856, 0, 0, 3672, 2856)
                            toBlackWhite8Bit(mainBuf, 3672, 2856, iThreshold)
                            bmp_tmp = New Bitmap(3672, 2856, 3672, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                        If (RoateCount = 1) Or (RoateCount = 3) Then
                            toGray8Bit(mainBuf, 2856, 3672)
                            Dim iThreshold As Integer = otsu(mainBuf, 2856, 3672, 0, 0, 2856, 3672)
                            toBlackWhite8Bit(mainBuf, 2856, 3672, iThreshold)
                            bmp_tmp = New Bitmap(2856, 3672, 2856, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                    Else
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim iThreshold As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, iThreshold)
                        bmp_tmp = New Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                ElseIf (myMainCam.maxWidth = 1600) Then
                    If ((ComboBox主头分辨率.SelectedIndex = 0) And (Config.是否纠偏 = False)) Then
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            toGray8Bit(mainBuf, 2000, 1600)
                            Dim iThreshold As Integer = otsu(mainBuf, 2000, 1600, 0, 0, 2000, 1600)
                            toBlackWhite8Bit(mainBuf, 2000, 1600, iThreshold)
                            bmp_tmp = New Bitmap(2000, 1600, 2000, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                        If (RoateCount = 1) Or (RoateCount = 3) Then
                            toGray8Bit(mainBuf, 1600, 2000)
                            Dim iThreshold As Integer = otsu(mainBuf, 1600, 2000, 0, 0, 1600, 2000)
                            toBlackWhite8Bit(mainBuf, 1600, 2000, iThreshold)
                            bmp_tmp = New Bitmap(1600, 2000, 1600, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        End If
                    Else
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim iThreshold As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, iThreshold)
                        bmp_tmp = New Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                Else
                    toGray8Bit(mainBuf, 图片宽度, 图片高度)
                    Dim iThreshold As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                    toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, iThreshold)
                    bmp_tmp = New Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                End If
                bmp_tmp.Palette = GetPalette()
                If (bmp_tmp IsNot Nothing) Then
                    CAM1_img = CType(bmp_tmp.Clone(), Bitmap)
                    bmp_tmp.Dispose()
                End If
                If GetBmp IsNot Nothing Then
                    GetBmp.Dispose()
                End If
            Else
                ' Colour mode. With Config.isDelBackCol set, DelBackColor2 works on mainBuf and
                ' CopyBitmap24 builds a 24-bit image with a stride of width times 3, for example
                ' 3672 * 3 = 11016 bytes per row. Without it, GetBmp itself becomes CAM1_img and
                ' is not disposed.
                If (Config.isDelBackCol = True) Then
                    If (myMainCam.maxWidth = 3264) Then
                        If ((ComboBox主头分辨率.SelectedIndex = 0) And (Config.是否纠偏 = False)) Then
                            If (RoateCount = 0) Or (RoateCount = 2) Then
                                DelBackColor2(mainBuf, 3672, 2856)
                                CAM1_img = CopyBitmap24(3672, 2856, 3672 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                            End If
                            If (RoateCount = 1) Or (RoateCount = 3) Then
                                DelBackColor2(mainBuf, 2856, 3672)
                                CAM1_img = CopyBitmap24(2856, 3672, 2856 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                            End If
                        Else
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                    ElseIf ((myMainCam.maxWidth = 1600) And (Config.是否纠偏 = False)) Then
                        If (ComboBox主头分辨率.SelectedIndex = 0) Then
                            If (RoateCount = 0) Or (RoateCount = 2) Then
                                DelBackColor2(mainBuf, 2000, 1600)
                                CAM1_img = CopyBitmap24(2000, 1600, 2000 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                            End If
                            If (RoateCount = 1) Or (RoateCount = 3) Then
                                DelBackColor2(mainBuf, 1600, 2000)
                                CAM1_img = CopyBitmap24(1600, 2000, 1600 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                            End If
                        Else
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                    Else
                        DelBackColor2(mainBuf, 图片宽度, 图片高度)
                        CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                    End If
                    If GetBmp IsNot Nothing Then
                        GetBmp.Dispose()
                    End If
                Else
                    ' CAM1_img and GetBmp now refer to the same bitmap object, so a later disposal
                    ' of CAM1_img also ends GetBmp.
                    CAM1_img = GetBmp
                End If
            End If
            ' With JoinInMainCam and the second camera checkbox both set, secIMG is drawn onto a
            ' copy of CAM1_img and followUpPro runs directly. 纠偏拍照 is reached only when no
            ' composite is made.
            If (JoinInMainCam = True) Then
                If (CheckBox打开副摄像头.Checked) Then
                    Dim ratio As Double
                    ' ratio converts panel pixels to frame pixels and takes the larger of the two
                    ' axis ratios. For a 2000 by 1600 frame in a 500 by 500 panel, 1600/500 = 3.2
                    ' and 2000/500 = 4, so ratio is 4.
                    ratio = myMainCam.height / Panel11.Height
                    If ratio < myMainCam.width / Panel11.Width Then
                        ratio = myMainCam.width / Panel11.Width
                    End If
                    Dim imgSrc As Bitmap
                    Dim imgDest As Bitmap
                    imgDest = secIMG
                    ' New Bitmap(w, h) has a 32-bit ARGB format, and Graphics.FromImage cannot
                    ' draw on an indexed image. Copying the frame here lets grey and
                    ' black-and-white frames take the second picture too.
                    imgSrc = New Bitmap(CAM1_img.Width, CAM1_img.Height)
                    Dim g = Graphics.FromImage(imgSrc)
                    g.DrawImage(CAM1_img, 0, 0)
                    Dim width As Integer
                    Dim height As Integer
                    ' A negative start means the preview begins that far inside the panel. Its
                    ' magnitude is taken off so the second picture lands where it appears on
                    ' screen.
                    If (图片起始X < 0) Then
                        width = 0 - 图片起始X
                    Else
                        width = 0
                    End If
                    If (图片起始Y < 0) Then
                        height = 0 - 图片起始Y
                    Else
                        height = 0
                    End If
                    ' The second picture's panel position, less the panel origin and the preview
                    ' offset, is scaled into frame pixels. With secCamLeft 300, Panel11.Left 100,
                    ' 图片起始X -20 and ratio 4, it is drawn at x = (300 - 100 - 20) * 4 = 720.
                    g.DrawImage(imgDest, CInt((Config.secCamLeft - Panel11.Left - width) * ratio), CInt((Config.secCamTop - Panel11.Top - height) * ratio))
                    g.Dispose()
                    ' The old frame is released and the composite takes its place for followUpPro.
                    CAM1_img.Dispose()
                    CAM1_img = imgSrc
                    followUpPro()
                ElseIf (Config.是否纠偏) Then
                    纠偏拍照()
                Else
                    followUpPro()
                End If
            ElseIf (Config.是否纠偏) Then
                纠偏拍照()
            Else
                followUpPro()
            End If
            ' When Config.addSound equals 1, snap.wav is played from the application folder after
            ' saving; if the file is missing, no sound plays and no error is raised.
            If (Config.addSound = 1) Then
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "snap.wav") Then
                    My.Computer.Audio.Play(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "snap.wav")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves CAM1_img as one picture. It may pass the image to CheckDirection and add a watermark,
    ''' then either hands it to 合并拍照 when merging or builds a file name from Config.命名方式, sets the
    ''' DPI, writes the file and records it in ListView1.
    ''' </summary>
    Private Sub followUpPro()
        If Config.isCheckDir = 1 Then
            CheckDirection(CAM1_img)
        End If
        If myMainCam.isWaterMark = True Then
            ' ConfigWaterMark returns the bitmap to carry on with, and CAM1_img is replaced by it.
            CAM1_img = ConfigWaterMark(CAM1_img)
        End If
        If CheckBox图像合并.Checked = True Then
            合并拍照(CAM1_img)
            CAM1_img.Dispose()
        Else
            ' The suffix from GetSuffix is read here, but UpdateSuffix advances it only after a
            ' successful save further down, so a failed save leaves the next name unchanged.
            Dim suffix As String = GetSuffix()
            Dim strFilePath As String = ""
            Dim strFileName As String = ""
            ' Mode 1 joins Config.命名规则 and the suffix with an underscore, or uses the suffix alone
            ' when the rule is empty. Mode 2 uses the time to the second, 3 the barcode and 4 a
            ' name typed by the user.
            If Config.命名方式 = 1 Then
                If Config.命名规则 = "" Then
                    strFileName = suffix
                Else
                    strFileName = (Config.命名规则 & "_") + suffix
                End If
            ElseIf Config.命名方式 = 2 Then
                strFileName = Format(Now, "yyyyMMddHHmmss")
            ElseIf Config.命名方式 = 3 Then
                ' A repeated barcode gets a counter: shots of A, A, A, B give A, A_1, A_2, B. An
                ' empty barcode falls back to the timestamp without changing the counts.
                strFileName = BarCodeStr
                If strFileName <> "" Then
                    If Not BarCounts.ContainsKey(strFileName) Then
                        BarCounts(strFileName) = 0
                    Else
                        BarCounts(strFileName) += 1
                        suffix = CStr(BarCounts(strFileName))
                        strFileName = strFileName + "_" + suffix
                    End If
                Else
                    strFileName = Format(Now, "yyyyMMddHHmmssfff")
                End If
                ' When FindChar returns true, the barcode name, counter included, is replaced by a
                ' plain timestamp.
                If FindChar(strFileName) Then
                    strFileName = Format(Now, "yyyyMMddHHmmss")
                End If
            ElseIf Config.命名方式 = 4 Then
                ' The name dialog opens only while neither WiseShoot nor TimingShot is visible.
                ' Otherwise the last FileNameStr from InputFileName is used again, and an empty
                ' one gives a timestamp.
                If WiseShoot.Visible = False And TimingShot.Visible = False Then
                    InputFileName.ShowDialog()
                End If

                strFileName = InputFileName.FileNameStr
                If strFileName = "" Then
                    strFileName = Format(Now, "yyyyMMddHHmmss")
                End If
            End If
            If (CAM1_img IsNot Nothing) Then
                ' DPI follows the camera. A 3264-wide camera at resolution index 0 gets 305,
                ' overridden for two DeviceVIDPID values according to Config.A3orA4: 0 gives 298
                ' or 291, any other value 212. A 1600-wide camera at index 0 gets 166, and every
                ' other case uses h_dpi.
                If myMainCam.maxWidth = 3264 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(305, 305)
                        If (DeviceVIDPID = "0ac83370") Then
                            If (Config.A3orA4 = 0) Then
                                CAM1_img.SetResolution(298, 298)
                            Else
                                CAM1_img.SetResolution(212, 212)
                            End If
                        End If
                        If (DeviceVIDPID = "0c456366") Then
                            If (Config.A3orA4 = 0) Then
                                CAM1_img.SetResolution(291, 291)
                            Else
                                CAM1_img.SetResolution(212, 212)
                            End If
                        End If
                    Else
                        CAM1_img.SetResolution(h_dpi, h_dpi)
                    End If
                ElseIf myMainCam.maxWidth = 1600 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(166, 166)
                    Else
                        CAM1_img.SetResolution(h_dpi, h_dpi)
                    End If
                Else
                    CAM1_img.SetResolution(h_dpi, h_dpi)
                End If
            End If
            ' multiPDFpPro sees every picture first. When multiPDFCombine is on and CheckBox保留素材
            ' is off, the picture goes only there and no separate file is written.
            multiPDFpPro(strFileName, CAM1_img)
            If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
                CAM1_img.Dispose()
                Exit Sub
            End If
            Dim fileExtend As String
            ' In ComboBox文件类型, index 0 is BMP, 1 JPEG, 2 TIFF, 3 PDF, 4 PNG and 5 GIF. Each branch
            ' adds its extension to strFileName, which the list shows, and joins it to TextBox文件目录
            ' to form the path.
            If ComboBox文件类型.SelectedIndex = 1 Then
                fileExtend = ".jpg"
                strFileName &= fileExtend
                strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                Dim myEncoderParameters As New Imaging.EncoderParameters
                ' The JPEG quality comes from Config.图像质量, converted to Long for the
                ' EncoderParameter.
                myEncoderParameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, CLng(Config.图像质量))
                ' The loop keeps the installed encoder whose MIME type is image/jpeg, so the
                ' quality setting can be passed along with it.
                Dim imageCodecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageEncoders()
                Dim myImageCodecInfo As Imaging.ImageCodecInfo = Nothing
                For Each imageCodec As Imaging.ImageCodecInfo In imageCodecs
                    If imageCodec.MimeType = "image/jpeg" Then
                        myImageCodecInfo = imageCodec
                    End If
                Next
                If strFilePath <> "" Or Not myImageCodecInfo Is Nothing Then
                    Try
                        ' A failed write is swallowed here; the file-existence check after the
                        ' format branches is what reports it.
                        CAM1_img.Save(strFilePath, myImageCodecInfo, myEncoderParameters)
                    Catch save_ex As Exception
                    End Try
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                fileExtend = ".bmp"
                strFileName &= fileExtend
                strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                Try
                    CAM1_img.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Bmp)
                Catch save_ex As Exception
                End Try
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                fileExtend = ".tif"
                strFileName &= fileExtend
                strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                Try
                    ' A 32-bit copy: libgdiplus cannot write an 8-bit indexed (grey, black-and-white) TIFF.
                    Dim tiffCopy As New Bitmap(CAM1_img)
                    tiffCopy.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Tiff)
                    tiffCopy.Dispose()
                Catch save_ex As Exception
                End Try
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                fileExtend = ".pdf"
                strFileName &= fileExtend
                strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                导出PDF函数(strFilePath, CAM1_img)
                ' PdfEncrypt works on the file that 导出PDF函数 has just written at strFilePath.
                PdfEncrypt(strFilePath)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                fileExtend = ".png"
                strFileName &= fileExtend
                strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                Try
                    CAM1_img.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Png)
                Catch save_ex As Exception
                End Try
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                fileExtend = ".gif"
                strFileName &= fileExtend
                strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                Try
                    CAM1_img.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Gif)
                Catch save_ex As Exception
                End Try
            End If
            ' A file that was not written is reported, and neither listed nor counted.
            If Not IO.File.Exists(strFilePath) Then
                ' SaveFailed receives CAM1_img. The early Return skips the disposal, the thumbnail
                ' and UpdateSuffix below.
                SaveFailed(strFilePath, CAM1_img)
                Return
            End If
            If (CheckBoxQR.Checked) Then
                ' When CheckBoxQR is set, the text from GetQRString is shown in the qr window,
                ' which is then brought to the front.
                qr.TextBox1.Text = GetQRString(CAM1_img)
                qr.Show()
                qr.Focus()
            End If
            Try
                ' The new ListView1 item uses ListView1.Items.Count as its image index, which
                ' matches the thumbnail just added while both lists grow together. Its Name holds
                ' the full path and its text the file name.
                Dim thumbBmp As Bitmap = GenThumbnail(CAM1_img)
                ImageList1.Images.Add(thumbBmp)
                ListView1.Items.Add(strFileName, ListView1.Items.Count)
                ListView1.Items(ListView1.Items.Count - 1).Name = strFilePath
                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
            Catch ex As Exception
            End Try
            CAM1_img.Dispose()
            UpdateSuffix()
            ' isCopy is a one-shot request: the saved path goes to printpath and CopyToPrint, then
            ' the flag is cleared.
            If isCopy = True Then
                printpath = strFilePath
                CopyToPrint(strFilePath)
                isCopy = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cuts up to five regions out of CAM1_img, or one when Config.是否多图裁剪 is off, using the bounds
    ''' getCutParameter derives from pVal. Each region is straightened by 角度, trimmed to last_w by
    ''' last_h, and saved with the same naming and format steps as followUpPro, but always at h_dpi.
    ''' </summary>
    Private Sub 纠偏拍照()
        Dim failCount As Integer = 0
        Dim endNum As Integer
        If Config.是否多图裁剪 = False Then
            endNum = 1
        Else
            endNum = 5
        End If
        For i As Integer = 1 To endNum
            ' getCutParameter sets x_min, x_max, y_min and y_max for region i. A region must span
            ' more than 100 pixels on both axes, or it counts as a failure.
            getCutParameter(pVal, i)
            If (x_max - x_min > 100 And y_max - y_min > 100) Then
                Dim new_width As Integer
                Dim new_height As Integer
                new_width = Math.Abs(x_max - x_min)
                new_height = Math.Abs(y_max - y_min)
                ' Each side is rounded to a multiple of 4 with CInt, which rounds halves to even:
                ' 1237 gives 309.25, then 309, then 1236, while 1238 gives 309.5, then 310, then
                ' 1240.
                new_width = CInt(new_width / 4)
                new_width *= 4
                new_height = CInt(new_height / 4)
                new_height *= 4
                If new_width = 0 Then
                    new_width += 32
                End If
                If new_height = 0 Then
                    new_height += 32
                End If
                Dim bmp As Bitmap = New Bitmap(new_width, new_height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(bmp)
                Dim rectSrc As Rectangle = New Rectangle(x_min, y_min, new_width, new_height)
                g.DrawImage(CAM1_img, 0, 0, rectSrc, GraphicsUnit.Pixel)
                g.Dispose()
                ''////////////////////裁图完成，开始进行旋转////////////////////////////
                Dim zoomw As Single
                ' The square canvas is as wide as the crop's diagonal, so the crop fits at any
                ' angle. A 1200 by 900 crop gives zoomw 1500 and is drawn at offset 150, 300 to
                ' sit in the middle.
                zoomw = CSng(Math.Sqrt(Math.Pow(bmp.Width, 2.0) + Math.Pow(bmp.Height, 2.0)))
                Dim wcha As Integer
                ' wcha and hcha centre a last_w by last_h window in the canvas. With zoomw 1500,
                ' last_w 1300 and last_h 1000, the window starts at 100, 250.
                wcha = CInt((zoomw - last_w) / 2)
                Dim hcha As Integer
                hcha = CInt((zoomw - last_h) / 2)
                Dim bmpTemp As Bitmap = New Bitmap(CInt(zoomw), CInt(zoomw), System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                Dim gTemp As Graphics = Graphics.FromImage(bmpTemp)
                Dim drawPoint As New System.Drawing.PointF((zoomw - bmp.Width) / 2, (zoomw - bmp.Height) / 2)

                ' Translating to the centre, rotating by 角度 degrees and translating back turns the
                ' drawing around the canvas centre rather than its top-left corner.
                gTemp.TranslateTransform(zoomw / 2, zoomw / 2)
                gTemp.RotateTransform(CSng(角度))
                gTemp.TranslateTransform(-zoomw / 2, -zoomw / 2)
                ' Clear ignores the transform and fills the whole canvas, so the corners the
                ' rotated crop leaves uncovered come out black.
                gTemp.Clear(Color.Black) 'clear the background.
                gTemp.DrawImage(bmp, drawPoint.X, drawPoint.Y)
                gTemp.Dispose()
                ' last_w and last_h are read but not set here. When either is 100 or less, nothing
                ' is saved for this region and only the disposal below runs.
                If (last_w > 100 And last_h > 100) Then
                    bmp.Dispose()
                    ' A plain bitmap: libgdiplus 6.1 aborts in RotateFlip (CheckDirection) on a drawn-on 24-bit one.
                    bmp = New Bitmap(last_w, last_h)
                    Dim grTemp As Graphics = Graphics.FromImage(bmp)
                    grTemp.DrawImage(bmpTemp, 0, 0, New Rectangle(wcha, hcha, last_w, last_h), GraphicsUnit.Pixel)
                    grTemp.Dispose()
                    If CheckBox图像合并.Checked = True Then
                        ' When merging, only the first region goes to 合并拍照; later regions are cut
                        ' and rotated but not used.
                        If (i < 2) Then
                            合并拍照(bmp)
                            bmp.Dispose()
                        End If
                    Else
                        If Config.isCheckDir = 1 Then
                            CheckDirection(bmp)
                        End If
                        If myMainCam.isWaterMark = True Then
                            bmp = ConfigWaterMark(bmp)
                        End If
                        ' Naming follows the same four modes as followUpPro and shares BarCounts,
                        ' so two regions cut from one capture with barcode A are named A and then
                        ' A_1.
                        Dim suffix As String = GetSuffix()
                        Dim strFilePath As String = ""
                        Dim strFileName As String = ""
                        If Config.命名方式 = 1 Then
                            If Config.命名规则 = "" Then
                                strFileName = suffix
                            Else
                                strFileName = (Config.命名规则 & "_") + suffix
                            End If
                        ElseIf Config.命名方式 = 2 Then
                            strFileName = Format(Now, "yyyyMMddHHmmss")
                        ElseIf Config.命名方式 = 3 Then
                            strFileName = BarCodeStr
                            If strFileName <> "" Then
                                If Not BarCounts.ContainsKey(strFileName) Then
                                    BarCounts(strFileName) = 0
                                Else
                                    BarCounts(strFileName) += 1
                                    suffix = CStr(BarCounts(strFileName))
                                    strFileName = strFileName + "_" + suffix
                                End If
                            Else
                                strFileName = Format(Now, "yyyyMMddHHmmssfff")
                            End If
                            If FindChar(strFileName) Then
                                strFileName = Format(Now, "yyyyMMddHHmmss")
                            End If
                        ElseIf Config.命名方式 = 4 Then
                            If WiseShoot.Visible = False And TimingShot.Visible = False Then
                                InputFileName.ShowDialog()
                            End If

                            strFileName = InputFileName.FileNameStr
                            If strFileName = "" Then
                                strFileName = Format(Now, "yyyyMMddHHmmss")
                            End If
                        End If
                        If Not (bmp Is Nothing) Then
                            ' Crops always take h_dpi, unlike the per-camera values in
                            ' followUpPro.
                            bmp.SetResolution(h_dpi, h_dpi)
                        End If
                        multiPDFpPro(strFileName, bmp)
                        ' This early exit skips the disposal at the end of the loop body, so both
                        ' bitmaps are released here first.
                        If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
                            bmp.Dispose()
                            bmpTemp.Dispose()
                            Continue For
                        End If
                        Dim fileExtend As String
                        If ComboBox文件类型.SelectedIndex = 1 Then
                            fileExtend = ".jpg"
                            strFileName &= fileExtend
                            strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                            Dim myEncoderParameters As New Imaging.EncoderParameters
                            myEncoderParameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, CLng(Config.图像质量))
                            Dim imageCodecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageEncoders()
                            Dim myImageCodecInfo As Imaging.ImageCodecInfo = Nothing
                            For Each imageCodec As Imaging.ImageCodecInfo In imageCodecs
                                If imageCodec.MimeType = "image/jpeg" Then
                                    myImageCodecInfo = imageCodec
                                End If
                            Next
                            If strFilePath <> "" Or Not myImageCodecInfo Is Nothing Then
                                Try
                                    bmp.Save(strFilePath, myImageCodecInfo, myEncoderParameters)
                                Catch save_ex As Exception
                                End Try
                            End If
                        ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                            fileExtend = ".bmp"
                            strFileName &= fileExtend
                            strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                            Try
                                bmp.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Bmp)
                            Catch save_ex As Exception
                            End Try
                        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                            fileExtend = ".tif"
                            strFileName &= fileExtend
                            strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                            Try
                                bmp.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Tiff)
                            Catch save_ex As Exception
                            End Try
                        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                            fileExtend = ".pdf"
                            strFileName &= fileExtend
                            strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                            导出PDF函数(strFilePath, bmp)
                            PdfEncrypt(strFilePath)
                        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                            fileExtend = ".png"
                            strFileName &= fileExtend
                            strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                            Try
                                bmp.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Png)
                            Catch save_ex As Exception
                            End Try
                        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                            fileExtend = ".gif"
                            strFileName &= fileExtend
                            strFilePath = TextBox文件目录.Text & (IO.Path.DirectorySeparatorChar & strFileName)
                            Try
                                bmp.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Gif)
                            Catch save_ex As Exception
                            End Try
                        End If
                        If Not IO.File.Exists(strFilePath) Then
                            ' SaveFailed receives bmp and bmpTemp, and Continue For skips both
                            ' their disposal below and UpdateSuffix.
                            SaveFailed(strFilePath, bmp, bmpTemp)
                            Continue For
                        End If
                        If (CheckBoxQR.Checked) Then
                            qr.TextBox1.Text = GetQRString(bmp)
                            qr.Show()
                            qr.Focus()
                        End If
                        Try
                            Dim thumbBmp As Bitmap = GenThumbnail(bmp)
                            ImageList1.Images.Add(thumbBmp)
                            ListView1.Items.Add(strFileName, ListView1.Items.Count)
                            ListView1.Items(ListView1.Items.Count - 1).Name = strFilePath
                            ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                        Catch ex As Exception
                        End Try
                        If isCopy = True Then
                            printpath = strFilePath
                            CopyToPrint(strFilePath)
                            isCopy = False
                        End If
                    End If
                    ' UpdateSuffix runs once for each region that reached the merge branch or a
                    ' successful save, so in multi-crop mode each saved crop gets its own suffix.
                    UpdateSuffix()
                End If
                ' Reached by each region that passed the size test and did not leave early,
                ' whether or not it was saved.
                bmp.Dispose()
                bmpTemp.Dispose()
            Else
                failCount += 1
            End If
        Next
        ' followUpPro saves the uncut CAM1_img only when failCount reaches 5, that is, when all
        ' five regions of a multi-crop capture were too small.
        If failCount = 5 Then
            followUpPro()
        End If
        ' All 40 entries of pVal are cleared, so the next capture does not reuse this one's
        ' values.
        For i As Integer = 0 To 39
            pVal(i) = 0
        Next
        ' The source frame is released once every region has been handled.
        CAM1_img.Dispose()
    End Sub
End Class

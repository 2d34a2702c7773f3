Partial Public Class Scan
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every capture routine in this class does nothing at all unless this is True.
    ''' </summary>
    Public isOpenMainCam As Boolean
    ''' <summary>
    ''' Rebuilt from mainBuf at the start of each capture and disposed before the routine leaves, on
    ''' its normal end and on its early returns alike, so it holds no usable image between completed
    ''' captures.
    ''' </summary>
    Dim CAM1_img As System.Drawing.Bitmap
    ''' <summary>
    ''' Forty-entry buffer handed to getCutParameter at each capture and zeroed again when a capture
    ''' runs to its end.
    ''' </summary>
    Private pVal(39) As Integer
    ''' <summary>
    ''' Crop bounds in CAM1_img pixel coordinates; a capture goes on only when x_max - x_min and
    ''' y_max - y_min both exceed 100.
    ''' </summary>
    Private x_min, x_max, y_min, y_max As Integer
    ''' <summary>
    ''' Rotation in degrees given to Graphics.RotateTransform; in the y-down image space a positive
    ''' value turns the crop clockwise.
    ''' </summary>
    Private 角度 As Double
    ''' <summary>
    ''' Size of the final page cut from the centre of the rotated square; if either side is 100 or
    ''' less, nothing is saved or passed on.
    ''' </summary>
    Private last_w As Integer
    Private last_h As Integer
    ''' <summary>
    ''' BarCounts holds each barcode used as a name and the count of its repeats.
    ''' </summary>
    Private BarCounts As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Written into each output bitmap with SetResolution for both axes, which changes only the
    ''' stored dpi and never resamples pixels.
    ''' </summary>
    Dim h_dpi As Integer
    ''' <summary>
    ''' Used as the file name in BarcodeRecognite_Scan; an empty value falls back to a timestamp.
    ''' </summary>
    Dim BarCodeStr As String
    Public Config As configObject

    ''' <summary>
    ''' Frame width in pixels; with three bytes a pixel the stride passed to CopyBitmap24 is three
    ''' times this, so rows carry no padding.
    ''' </summary>
    Private 图片宽度 As Integer
    Private 图片高度 As Integer
    Private GetBmp As Bitmap
    ''' <summary>
    ''' Raw frame bytes that every capture routine copies into CAM1_img.
    ''' </summary>
    Private mainBuf() As Byte

    ''' <summary>
    ''' A one-shot print request: a pCopyImage capture in Document_CopyImage_Scan prints its saved
    ''' page and then clears this.
    ''' </summary>
    Private isCopy As Boolean
    ''' <summary>
    ''' Holds the path of the last page handed to CopyToPrint.
    ''' </summary>
    Dim printpath As String

    ''' <summary>
    ''' Reports a page that could not be written and releases the bitmaps made for it.
    ''' </summary>
    Private Sub SaveFailed(ByVal path As String, ByVal ParamArray images() As Bitmap)
        MsgBox("保存失败：" & path)
        ' Every bitmap passed in is disposed, so callers must not touch any of them afterwards.
        For Each picture As Bitmap In images
            picture.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Removes the background, crops and deskews the frame, turns it upright in document mode,
    ''' saves it as a JPEG, lists it, and in copy mode prints it once.
    ''' </summary>
    Sub Document_CopyImage_Scan()
        If isOpenMainCam Then
            ' Only this routine and BarcodeRecognite_Scan remove the background before copying;
            ' the PDF, ID card and timed modes keep the raw frame.
            DelBackColor2(mainBuf, 图片宽度, 图片高度) '去背景，不进行颜色黑白处理
            ' mainBuf must hold 图片宽度 * 图片高度 * 3 bytes, which CAM1_img copies.
            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
            If GetBmp IsNot Nothing Then
                GetBmp.Dispose()
            End If
            getCutParameter(pVal, 1)

            ' And evaluates both sides; both spans must exceed 100, so bounds 50..1053 by 200..803
            ' pass, giving spans of 1003 and 603.
            If (x_max - x_min > 100) And (y_max - y_min > 100) Then
                Dim rect_width As Integer = Math.Abs(x_max - x_min) '矩形截图的宽度
                Dim rect_height As Integer = Math.Abs(y_max - y_min) '矩形截图的高度

                ' Integer / 4 gives a Double and the assignment rounds half to even, so each side
                ' goes to a nearby multiple of 4 and can grow by up to 2. For example, 1003 gives
                ' 250.75, then 251, then 1004; 1002 gives 250.5, then 250, then 1000; 1006 gives
                ' 251.5, then 252, then 1008.
                rect_width = rect_width / 4 '使proc_sub_rect的宽度能被4整除
                rect_width = rect_width * 4
                rect_height = rect_height / 4 '使proc_sub_rect的高度能被4整除
                rect_height = rect_height * 4

                ' Keeps the Bitmap constructor from getting a zero side; after the span test
                ' above, each rounded side is at least 100 here, since 101 rounds to 100.
                If rect_width = 0 Then
                    rect_width = rect_width + 32
                End If
                If rect_height = 0 Then
                    rect_height = rect_height + 32
                End If

                Dim proc_sub_rect As New Bitmap(rect_width, rect_height, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(proc_sub_rect)
                ' The source rectangle starts at the crop corner and, after rounding, may reach up
                ' to 2 pixels past x_max or y_max.
                Dim sRect As New Rectangle(x_min, y_min, rect_width, rect_height)
                g.DrawImage(CAM1_img, 0, 0, sRect, GraphicsUnit.Pixel)
                g.Dispose()

                ' A square as wide as the crop's diagonal holds the crop at any angle; for 1000 x
                ' 600 the side is sqrt(1360000), about 1166.19.
                Dim proc_sub_side As Single = Math.Sqrt(proc_sub_rect.Width ^ 2 + proc_sub_rect.Height ^ 2) '截图的对角线边长
                ' These offsets centre the final last_w x last_h window in the square; with side
                ' 1166.19 and last_w 900 the offset is 133.1, stored as 133.
                Dim last_w_offset As Integer = (proc_sub_side - last_w) / 2
                Dim last_h_offset As Integer = (proc_sub_side - last_h) / 2

                ' The Single side is rounded to an Integer pixel size here, 1166 in the example,
                ' while drawPoint and the transforms keep the fractional value.
                Dim proc_rotate_rect As New Bitmap(proc_sub_side, proc_sub_side, Imaging.PixelFormat.Format24bppRgb)  '用于旋转的图
                Dim g2 = Graphics.FromImage(proc_rotate_rect)
                ' Puts the crop in the centre of the square, at (83.1, 283.1) for the 1000 x 600
                ' example.
                Dim drawPoint As New PointF((proc_sub_side - proc_sub_rect.Width) / 2, (proc_sub_side - proc_sub_rect.Height) / 2)
                ' Translate to the centre, rotate, then translate back: the rotation pivots on the
                ' centre of the square, so the centred crop turns in place.
                g2.TranslateTransform(proc_sub_side / 2, proc_sub_side / 2) '位移
                g2.RotateTransform(角度)
                g2.TranslateTransform(-1 * proc_sub_side / 2, -1 * proc_sub_side / 2)
                ' Clear ignores the world transform and fills the whole square, so the corners
                ' that the rotated crop leaves bare stay black.
                g2.Clear(System.Drawing.Color.Black)
                g2.DrawImage(proc_sub_rect, drawPoint.X, drawPoint.Y)
                g2.Dispose()

                ' If either final side is 100 or less, saving is skipped, but both working bitmaps
                ' are still disposed below and pVal is cleared.
                If (last_w > 100 And last_h > 100) Then
                    ' The unrotated crop is no longer needed once it has been drawn into the
                    ' square, so it is released before the variable is reused for the final page.
                    proc_sub_rect.Dispose()
                    ' A plain bitmap: libgdiplus 6.1 aborts in RotateFlip (CheckDirection) on a drawn-on 24-bit one.
                    proc_sub_rect = New Bitmap(last_w, last_h)
                    Dim g3 = Graphics.FromImage(proc_sub_rect)
                    ' Copies the centred last_w x last_h window of the rotated square to the page
                    ' origin.
                    g3.DrawImage(proc_rotate_rect, 0, 0, New Rectangle(last_w_offset, last_h_offset, last_w, last_h), GraphicsUnit.Pixel)
                    g3.Dispose()

                    ' Only pDocument captures are turned upright; a pCopyImage capture is deskewed
                    ' but its direction is left as it is.
                    If MySub.mCaptureType = MySub.CaptureType.pDocument Then
                        '自动方向更正
                        CheckDirection(proc_sub_rect)
                    End If

                    Dim saveFilename = GetSuffix() '生成后缀
                    Dim strFullPath As String = ""
                    Dim filename As String = "" '文件名
                    ' An empty 命名规则 gives the bare suffix; otherwise the rule and the suffix are
                    ' joined with an underscore, so rule A and suffix S give A_S.
                    If Config.命名规则 = "" Then
                        filename = saveFilename
                    Else
                        filename = Config.命名规则 & "_" & saveFilename
                    End If
                    ' Only the stored metadata changes: at 300 dpi a page 2480 pixels wide reads
                    ' as about 8.27 inches.
                    proc_sub_rect?.SetResolution(h_dpi, h_dpi) '设置图片dpi
                    Dim strs = ".jpg"
                    filename &= strs
                    ' The name already carries .jpg, so the list item text and the file on disk
                    ' share the same name.
                    strFullPath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & filename


                    Dim pram As New System.Drawing.Imaging.EncoderParameters()
                    ' The collection was built with room for one parameter, and that slot holds
                    ' the JPEG quality from Config.图像质量.
                    pram.Param(0) = New System.Drawing.Imaging.EncoderParameter(Imaging.Encoder.Quality, Config.图像质量)
                    Dim jpgEncoder As System.Drawing.Imaging.ImageCodecInfo
                    Dim myImageCodecInfo() As System.Drawing.Imaging.ImageCodecInfo
                    myImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                    Dim encoderInfo As Imaging.ImageCodecInfo
                    encoderInfo = Nothing
                    ' Scans every installed encoder; if more than one reports image/jpeg, the last
                    ' one wins.
                    For Each jpgEncoder In myImageCodecInfo
                        If jpgEncoder.MimeType = "image/jpeg" Then
                            encoderInfo = jpgEncoder
                        End If
                    Next
                    If strFullPath <> "" Or encoderInfo IsNot Nothing Then
                        Try
                            proc_sub_rect.Save(strFullPath, encoderInfo, pram)
                        Catch save_ex As Exception
                            ' A page that cannot be written is reported, and neither listed nor counted.
                            SaveFailed(strFullPath, proc_sub_rect, proc_rotate_rect, CAM1_img)
                            Return
                        End Try
                    End If

                    Try '生成缩略图
                        ' A failure while listing is swallowed: the saved file stays on disk, it
                        ' just has no list entry.
                        Dim thumbimage = GenThumbnail(proc_sub_rect)
                        Me.ImageList1.Images.Add(thumbimage)
                        ' The image index is the item count before the add, which points at the
                        ' thumbnail just added only while ImageList1 and ListView1 grow one for
                        ' one.
                        Me.ListView1.Items.Add(filename, Me.ListView1.Items.Count)

                        ' Items.Count - 1 is the item just added.
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = strFullPath '加上全路径
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()  '使ensure滚轮自动滚到当前项
                    Catch ex As Exception
                    End Try
                    ' This runs only when Save did not throw, whether or not the listing
                    ' succeeded.
                    UpdateSuffix()

                    ' Printing needs both pCopyImage and isCopy; because isCopy is cleared
                    ' afterwards, each request gives exactly one print.
                    If MySub.mCaptureType = MySub.CaptureType.pCopyImage Then
                        If isCopy Then
                            printpath = strFullPath
                            CopyToPrint(strFullPath)
                            isCopy = False
                        End If

                    End If


                End If
                proc_sub_rect.Dispose()
                proc_rotate_rect.Dispose()
            End If
            ' This clears pVal(0) to pVal(39), all 40 entries.
            For i = 0 To 39
                pVal(i) = 0
            Next i
            CAM1_img.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Crops and deskews the frame the same way as the document mode, but names the JPEG after the
    ''' barcode read and turns the page upright only when Config.isCheckDir is 1.
    ''' </summary>
    Sub BarcodeRecognite_Scan()
        If isOpenMainCam Then
            DelBackColor2(mainBuf, 图片宽度, 图片高度) '去背景，不进行颜色黑白处理
            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
            If GetBmp IsNot Nothing Then
                GetBmp.Dispose()
            End If
            getCutParameter(pVal, 1)

            If (x_max - x_min > 100) And (y_max - y_min > 100) Then
                Dim rect_width As Integer = Math.Abs(x_max - x_min) '矩形截图的宽度
                Dim rect_height As Integer = Math.Abs(y_max - y_min) '矩形截图的高度

                rect_width = rect_width / 4 '使proc_sub_rect的宽度能被4整除
                rect_width = rect_width * 4
                rect_height = rect_height / 4 '使proc_sub_rect的高度能被4整除
                rect_height = rect_height * 4

                If rect_width = 0 Then
                    rect_width = rect_width + 32
                End If
                If rect_height = 0 Then
                    rect_height = rect_height + 32
                End If

                Dim proc_sub_rect As New Bitmap(rect_width, rect_height, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(proc_sub_rect)
                Dim sRect As New Rectangle(x_min, y_min, rect_width, rect_height)
                g.DrawImage(CAM1_img, 0, 0, sRect, GraphicsUnit.Pixel)
                g.Dispose()

                Dim proc_sub_side As Single = Math.Sqrt(proc_sub_rect.Width ^ 2 + proc_sub_rect.Height ^ 2) '截图的对角线边长
                Dim last_w_offset As Integer = (proc_sub_side - last_w) / 2
                Dim last_h_offset As Integer = (proc_sub_side - last_h) / 2

                Dim proc_rotate_rect As New Bitmap(proc_sub_side, proc_sub_side, Imaging.PixelFormat.Format24bppRgb)  '用于旋转的图
                Dim g2 = Graphics.FromImage(proc_rotate_rect)
                Dim drawPoint As New PointF((proc_sub_side - proc_sub_rect.Width) / 2, (proc_sub_side - proc_sub_rect.Height) / 2)
                g2.TranslateTransform(proc_sub_side / 2, proc_sub_side / 2) '位移
                g2.RotateTransform(角度)
                g2.TranslateTransform(-1 * proc_sub_side / 2, -1 * proc_sub_side / 2)
                g2.Clear(System.Drawing.Color.Black)
                g2.DrawImage(proc_sub_rect, drawPoint.X, drawPoint.Y)
                g2.Dispose()

                If (last_w > 100 And last_h > 100) Then
                    proc_sub_rect.Dispose()
                    ' A plain bitmap: libgdiplus 6.1 aborts in RotateFlip (CheckDirection) on a drawn-on 24-bit one.
                    proc_sub_rect = New Bitmap(last_w, last_h)
                    Dim g3 = Graphics.FromImage(proc_sub_rect)
                    g3.DrawImage(proc_rotate_rect, 0, 0, New Rectangle(last_w_offset, last_h_offset, last_w, last_h), GraphicsUnit.Pixel)
                    g3.Dispose()

                    ' Here the choice comes from configuration rather than the capture type.
                    If Config.isCheckDir = 1 Then
                        '自动方向更正
                        CheckDirection(proc_sub_rect)
                    End If

                    Dim saveFilename = GetSuffix() '生成后缀
                    Dim strFullPath As String = ""
                    Dim filename As String = "" '文件名
                    ' The barcode text starts the name; neither 命名规则 nor the GetSuffix value is
                    ' used unless it is replaced by a repeat count below.
                    filename = BarCodeStr

                    ' A repeat of a barcode gets _1, _2 and so on, and a new barcode has no
                    ' suffix. Captures reading ABC, ABC, XYZ, ABC give ABC, ABC_1, XYZ, ABC_2.
                    If filename <> "" Then
                        ' Keys are the raw barcode text, compared case-sensitively by the default
                        ' Dictionary string comparer.
                        If Not BarCounts.ContainsKey(filename) Then
                            BarCounts(filename) = 0
                        Else
                            BarCounts(filename) += 1
                            saveFilename = BarCounts(filename)
                            filename = filename & "_" & saveFilename
                        End If
                    Else
                        ' An empty read leaves the counts as they were. ABC, then no barcode, then ABC
                        ' gives ABC, a timestamp, then ABC_1. The timestamp has milliseconds, so two
                        ' unreadable captures in the same second get names of their own.
                        filename = Format(Now, "yyyyMMddHHmmssfff")
                    End If
                    ' FindChar is tested after counting, so a flagged barcode still advances its
                    ' count in BarCounts, while the file gets a timestamp to the second with no
                    ' count suffix.
                    If FindChar(filename) Then
                        filename = Format(Now, "yyyyMMddHHmmss")
                    End If

                    proc_sub_rect?.SetResolution(h_dpi, h_dpi) '设置图片dpi
                    Dim strs = ".jpg"
                    filename &= strs
                    strFullPath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & filename

                    ' The encoder lookup and save work as in Document_CopyImage_Scan.
                    Dim PARAM As New Imaging.EncoderParameters()  'jpg保存代码
                    PARAM.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, Config.图像质量)
                    Dim jpgEncoder As System.Drawing.Imaging.ImageCodecInfo
                    Dim myImageCodecInfo() As System.Drawing.Imaging.ImageCodecInfo
                    myImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                    Dim encoderInfo As Imaging.ImageCodecInfo
                    encoderInfo = Nothing
                    For Each jpgEncoder In myImageCodecInfo
                        If jpgEncoder.MimeType = "image/jpeg" Then
                            encoderInfo = jpgEncoder
                        End If
                    Next
                    If strFullPath <> "" Or encoderInfo IsNot Nothing Then
                        Try
                            proc_sub_rect.Save(strFullPath, encoderInfo, PARAM)
                        Catch save_ex As Exception
                            ' A page that cannot be written is reported, and neither listed nor counted.
                            SaveFailed(strFullPath, proc_sub_rect, proc_rotate_rect, CAM1_img)
                            Return
                        End Try
                    End If

                    Try '生成缩略图
                        Dim thumbimage = GenThumbnail(proc_sub_rect)
                        Me.ImageList1.Images.Add(thumbimage)
                        Me.ListView1.Items.Add(filename, Me.ListView1.Items.Count)
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = strFullPath '加上全路径
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible() '使ensure滚轮自动滚到当前项
                    Catch ex As Exception
                    End Try

                    ' There is no print step in barcode mode; UpdateSuffix still runs even though
                    ' this name did not use the suffix.
                    UpdateSuffix()
                End If
                ' At this point proc_sub_rect is the final page if one was made and the unrotated
                ' crop otherwise; either way each bitmap is disposed exactly once.
                proc_sub_rect.Dispose()
                proc_rotate_rect.Dispose()
            End If
            ' Zeroed on every path that reaches the end, including when the crop spans were too
            ' small.
            For i = 0 To 39
                pVal(i) = 0
            Next i
            CAM1_img.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Crops and deskews the raw frame, with no background removal and no direction correction,
    ''' then either adds it to a multi-page PDF or writes a one-page PDF.
    ''' </summary>
    Sub Single_Multi_PDF_Scan()
        If isOpenMainCam Then
            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
            If GetBmp IsNot Nothing Then
                GetBmp.Dispose()
            End If
            getCutParameter(pVal, 1)

            If (x_max - x_min > 100) And (y_max - y_min > 100) Then
                Dim rect_width As Integer = Math.Abs(x_max - x_min) '矩形截图的宽度
                Dim rect_height As Integer = Math.Abs(y_max - y_min) '矩形截图的高度

                rect_width = rect_width / 4 '使proc_sub_rect的宽度能被4整除
                rect_width = rect_width * 4
                rect_height = rect_height / 4 '使proc_sub_rect的高度能被4整除
                rect_height = rect_height * 4

                If rect_width = 0 Then
                    rect_width = rect_width + 32
                End If
                If rect_height = 0 Then
                    rect_height = rect_height + 32
                End If

                Dim proc_sub_rect As New Bitmap(rect_width, rect_height, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(proc_sub_rect)
                Dim sRect As New Rectangle(x_min, y_min, rect_width, rect_height)
                g.DrawImage(CAM1_img, 0, 0, sRect, GraphicsUnit.Pixel)
                g.Dispose()

                Dim proc_sub_side As Single = Math.Sqrt(proc_sub_rect.Width ^ 2 + proc_sub_rect.Height ^ 2) '截图的对角线边长
                Dim last_w_offset As Integer = (proc_sub_side - last_w) / 2
                Dim last_h_offset As Integer = (proc_sub_side - last_h) / 2

                Dim proc_rotate_rect As New Bitmap(proc_sub_side, proc_sub_side, Imaging.PixelFormat.Format24bppRgb)  '用于旋转的图
                Dim g2 = Graphics.FromImage(proc_rotate_rect)
                Dim drawPoint As New PointF((proc_sub_side - proc_sub_rect.Width) / 2, (proc_sub_side - proc_sub_rect.Height) / 2)
                g2.TranslateTransform(proc_sub_side / 2, proc_sub_side / 2) '位移
                g2.RotateTransform(角度)
                g2.TranslateTransform(-1 * proc_sub_side / 2, -1 * proc_sub_side / 2)
                g2.Clear(System.Drawing.Color.Black)
                g2.DrawImage(proc_sub_rect, drawPoint.X, drawPoint.Y)
                g2.Dispose()

                If (last_w > 100 And last_h > 100) Then
                    proc_sub_rect.Dispose()
                    ' The page keeps 24-bit RGB here, unlike the plain bitmap the document and
                    ' barcode modes build before CheckDirection.
                    proc_sub_rect = New Bitmap(last_w, last_h, Imaging.PixelFormat.Format24bppRgb)
                    Dim g3 As Graphics = Graphics.FromImage(proc_sub_rect)
                    g3.DrawImage(proc_rotate_rect, 0, 0, New Rectangle(last_w_offset, last_h_offset, last_w, last_h), GraphicsUnit.Pixel)
                    g3.Dispose()

                    Dim saveFilename = GetSuffix()
                    Dim strFullPath As String = ""
                    Dim filename As String = ""
                    If Config.命名规则 = "" Then
                        filename = saveFilename
                    Else
                        filename = Config.命名规则 & "_" & saveFilename
                    End If
                    '设置图片dpi
                    proc_sub_rect?.SetResolution(h_dpi, h_dpi)

                    ' Multi-page mode hands the page and its name, without an extension, to
                    ' multiPDFpPro and leaves at once: nothing is listed, UpdateSuffix is not
                    ' called and pVal is not cleared.
                    If MySub.mCaptureType = MySub.CaptureType.pMultiPDF Then
                        multiPDFpPro(filename, proc_sub_rect)
                        ' The page is disposed as soon as multiPDFpPro returns, so that routine
                        ' must copy anything it keeps.
                        proc_sub_rect.Dispose()
                        proc_rotate_rect.Dispose()
                        CAM1_img.Dispose()
                        Return
                    End If

                    ' The name gets .pdf, so the list item text matches the file on disk.
                    Dim strs = ".pdf"
                    filename &= strs
                    strFullPath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & filename

                    导出PDF函数(strFullPath, proc_sub_rect)

                    ' PdfEncrypt works on the file that 导出PDF函数 has just written to strFullPath,
                    ' so the export must come first.
                    PdfEncrypt(strFullPath)

                    Try
                        ' The thumbnail is built from the page bitmap, not read back from the PDF.
                        Dim thumbimage = GenThumbnail(proc_sub_rect)
                        Me.ImageList1.Images.Add(thumbimage)
                        Me.ListView1.Items.Add(filename, Me.ListView1.Items.Count)

                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = strFullPath '加上全路径

                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()  '使ensure滚轮自动滚到当前项
                    Catch ex As Exception
                    End Try
                    UpdateSuffix()


                End If
                proc_sub_rect.Dispose()
                proc_rotate_rect.Dispose()
            End If


            For i = 0 To 39
                pVal(i) = 0
            Next i
            CAM1_img.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Crops and deskews one card side from the raw frame and passes it on for merging; nothing is
    ''' saved or listed here.
    ''' </summary>
    Sub IdCard_Scan()
        If isOpenMainCam Then
            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
            If GetBmp IsNot Nothing Then
                GetBmp.Dispose()
            End If
            getCutParameter(pVal, 1)

            If (x_max - x_min > 100) And (y_max - y_min > 100) Then
                Dim rect_width As Integer = Math.Abs(x_max - x_min) '矩形截图的宽度
                Dim rect_height As Integer = Math.Abs(y_max - y_min) '矩形截图的高度

                rect_width = rect_width / 4 '使proc_sub_rect的宽度能被4整除
                rect_width = rect_width * 4
                rect_height = rect_height / 4 '使proc_sub_rect的高度能被4整除
                rect_height = rect_height * 4

                If rect_width = 0 Then
                    rect_width = rect_width + 32
                End If
                If rect_height = 0 Then
                    rect_height = rect_height + 32
                End If

                Dim proc_sub_rect As New Bitmap(rect_width, rect_height, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(proc_sub_rect)
                Dim sRect As New Rectangle(x_min, y_min, rect_width, rect_height)
                g.DrawImage(CAM1_img, 0, 0, sRect, GraphicsUnit.Pixel)
                g.Dispose()

                Dim proc_sub_side As Single = Math.Sqrt(proc_sub_rect.Width ^ 2 + proc_sub_rect.Height ^ 2) '截图的对角线边长
                Dim last_w_offset As Integer = (proc_sub_side - last_w) / 2
                Dim last_h_offset As Integer = (proc_sub_side - last_h) / 2

                Dim proc_rotate_rect As New Bitmap(proc_sub_side, proc_sub_side, Imaging.PixelFormat.Format24bppRgb)  '用于旋转的图
                Dim g2 = Graphics.FromImage(proc_rotate_rect)
                Dim drawPoint As New PointF((proc_sub_side - proc_sub_rect.Width) / 2, (proc_sub_side - proc_sub_rect.Height) / 2)
                g2.TranslateTransform(proc_sub_side / 2, proc_sub_side / 2) '位移
                g2.RotateTransform(角度)
                g2.TranslateTransform(-1 * proc_sub_side / 2, -1 * proc_sub_side / 2)
                g2.Clear(System.Drawing.Color.Black)
                g2.DrawImage(proc_sub_rect, drawPoint.X, drawPoint.Y)
                g2.Dispose()

                If (last_w > 100 And last_h > 100) Then
                    proc_sub_rect.Dispose()
                    ' The page stays 24-bit RGB and is not turned upright in this mode.
                    proc_sub_rect = New Bitmap(last_w, last_h, Imaging.PixelFormat.Format24bppRgb)
                    Dim g3 As Graphics = Graphics.FromImage(proc_sub_rect)
                    g3.DrawImage(proc_rotate_rect, 0, 0, New Rectangle(last_w_offset, last_h_offset, last_w, last_h), GraphicsUnit.Pixel)
                    g3.Dispose()

                    '***********************两张拼接的代码***************Begin*****************************

                    ' A side counts only once a card was found and kept.
                    takePhotoCount += 1
                    身份证合并拍照(proc_sub_rect)


                    '*************************************End***********************************************

                End If
                ' The page is disposed right after 身份证合并拍照 returns, so that routine must copy any
                ' pixels it keeps.
                proc_sub_rect.Dispose()
                proc_rotate_rect.Dispose()
            End If
            For i = 0 To 39
                pVal(i) = 0
            Next i
            CAM1_img.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Follows the document mode's path without background removal, direction correction or
    ''' printing: crop, deskew, save a JPEG, list it, then UpdateSuffix.
    ''' </summary>
    Sub Wise_Timing_Scan()
        If isOpenMainCam Then
            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
            If GetBmp IsNot Nothing Then
                GetBmp.Dispose()
            End If
            getCutParameter(pVal, 1)

            If (x_max - x_min > 100) And (y_max - y_min > 100) Then
                Dim rect_width As Integer = Math.Abs(x_max - x_min) '矩形截图的宽度
                Dim rect_height As Integer = Math.Abs(y_max - y_min) '矩形截图的高度

                rect_width = rect_width / 4 '使proc_sub_rect的宽度能被4整除
                rect_width = rect_width * 4
                rect_height = rect_height / 4 '使proc_sub_rect的高度能被4整除
                rect_height = rect_height * 4

                If rect_width = 0 Then
                    rect_width = rect_width + 32
                End If
                If rect_height = 0 Then
                    rect_height = rect_height + 32
                End If

                Dim proc_sub_rect As New Bitmap(rect_width, rect_height, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(proc_sub_rect)
                Dim sRect As New Rectangle(x_min, y_min, rect_width, rect_height)
                g.DrawImage(CAM1_img, 0, 0, sRect, GraphicsUnit.Pixel)
                g.Dispose()

                Dim proc_sub_side As Single = Math.Sqrt(proc_sub_rect.Width ^ 2 + proc_sub_rect.Height ^ 2) '截图的对角线边长
                Dim last_w_offset As Integer = (proc_sub_side - last_w) / 2
                Dim last_h_offset As Integer = (proc_sub_side - last_h) / 2

                Dim proc_rotate_rect As New Bitmap(proc_sub_side, proc_sub_side, Imaging.PixelFormat.Format24bppRgb)  '用于旋转的图
                Dim g2 = Graphics.FromImage(proc_rotate_rect)
                Dim drawPoint As New PointF((proc_sub_side - proc_sub_rect.Width) / 2, (proc_sub_side - proc_sub_rect.Height) / 2)
                g2.TranslateTransform(proc_sub_side / 2, proc_sub_side / 2) '位移
                g2.RotateTransform(角度)
                g2.TranslateTransform(-1 * proc_sub_side / 2, -1 * proc_sub_side / 2)
                g2.Clear(System.Drawing.Color.Black)
                g2.DrawImage(proc_sub_rect, drawPoint.X, drawPoint.Y)
                g2.Dispose()

                If (last_w > 100 And last_h > 100) Then
                    proc_sub_rect.Dispose()
                    ' The final page here is 24-bit RGB, like the PDF and ID card modes.
                    proc_sub_rect = New Bitmap(last_w, last_h, Imaging.PixelFormat.Format24bppRgb)
                    Dim g3 As Graphics = Graphics.FromImage(proc_sub_rect)
                    g3.DrawImage(proc_rotate_rect, 0, 0, New Rectangle(last_w_offset, last_h_offset, last_w, last_h), GraphicsUnit.Pixel)
                    g3.Dispose()

                    Dim saveFilename = GetSuffix() '生成后缀
                    Dim strFullPath As String = ""
                    Dim filename As String = "" '文件名
                    If Config.命名规则 = "" Then
                        filename = saveFilename
                    Else
                        filename = Config.命名规则 & "_" & saveFilename
                    End If
                    proc_sub_rect?.SetResolution(h_dpi, h_dpi) '设置图片dpi
                    Dim strs = ".jpg"
                    filename &= strs
                    strFullPath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & filename


                    Dim pram As New System.Drawing.Imaging.EncoderParameters()
                    pram.Param(0) = New System.Drawing.Imaging.EncoderParameter(Imaging.Encoder.Quality, Config.图像质量)
                    Dim jpgEncoder As System.Drawing.Imaging.ImageCodecInfo
                    Dim myImageCodecInfo() As System.Drawing.Imaging.ImageCodecInfo
                    myImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                    Dim encoderInfo As Imaging.ImageCodecInfo
                    encoderInfo = Nothing
                    For Each jpgEncoder In myImageCodecInfo
                        If jpgEncoder.MimeType = "image/jpeg" Then
                            encoderInfo = jpgEncoder
                        End If
                    Next
                    ' The save, the failure handling and the listing below work as in
                    ' Document_CopyImage_Scan.
                    If strFullPath <> "" Or encoderInfo IsNot Nothing Then
                        Try
                            proc_sub_rect.Save(strFullPath, encoderInfo, pram)
                        Catch save_ex As Exception
                            ' A page that cannot be written is reported, and neither listed nor counted.
                            SaveFailed(strFullPath, proc_sub_rect, proc_rotate_rect, CAM1_img)
                            Return
                        End Try
                    End If

                    Try '生成缩略图
                        Dim thumbimage = GenThumbnail(proc_sub_rect)
                        Me.ImageList1.Images.Add(thumbimage)
                        Me.ListView1.Items.Add(filename, Me.ListView1.Items.Count)

                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = strFullPath '加上全路径
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()  '使ensure滚轮自动滚到当前项
                    Catch ex As Exception
                    End Try
                    ' This runs only when Save did not throw.
                    UpdateSuffix()
                End If
                ' Both working bitmaps are released whether or not a page was saved.
                proc_sub_rect.Dispose()
                proc_rotate_rect.Dispose()
            End If


            For i = 0 To 39
                pVal(i) = 0
            Next i
            ' CAM1_img is released last, after both bitmaps drawn from it.
            CAM1_img.Dispose()
        End If

    End Sub

End Class

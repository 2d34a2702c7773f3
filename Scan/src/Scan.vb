' Runs the scanning form's camera, recognition and export logic. It checks connected cameras
' against a fixed list of device ids. It also passes frames from the main and secondary camera
' callbacks to rotation routines and queues their processing on the form's thread, and drives a
' focus check from a timer. The callbacks and handlers share bufo and bufo2, and the timer ticks
' share SteadyCount2 and isSteady2. Images are read for QR codes and barcodes, turned upright and
' thumbnailed, and PDFs are built by saving JPEGs to a temporary file and passing their
' gb2312-encoded paths to pdf_start, pdf_addPage and pdf_end in that order.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form


    Friend WithEvents CheckBoxQR As System.Windows.Forms.CheckBox

    Friend WithEvents CheckBoxDir As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPDF加密 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxSound As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonLoad As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    Friend WithEvents ToolStripButtonFocus As System.Windows.Forms.ToolStripButton
    Friend WithEvents TimerFocus As System.Windows.Forms.Timer
    Friend WithEvents RadioButtonA3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonA4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox

    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox

    Friend WithEvents Bt_IDCard As System.Windows.Forms.Button

    Friend WithEvents Bt_SinglePDF As System.Windows.Forms.Button
    Friend WithEvents Bt_MultiPDF As System.Windows.Forms.Button
    Friend WithEvents Bt_BarCode As System.Windows.Forms.Button
    Friend WithEvents Bt_Document As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox

    Friend WithEvents psd As System.Windows.Forms.PageSetupDialog



    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents sbProgress As System.Windows.Forms.StatusBarPanel

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Walks each camera index reported by CAMAPI_CameraCount, reads its 8-byte id into pdevid,
    ''' decodes it as gb2312 text and returns True at the first id found in the fixed list; a count
    ''' of zero or no match ends the loop with False.
    ''' </summary>
    Function CheckDevice() As Boolean
        Dim devcount As Integer
        Dim pdevid(7) As Byte
        Dim bufstring As String
        devcount = CAMAPI_CameraCount()
        Dim xnum As Integer = 0
        For xnum = 0 To devcount - 1
            CAM_GetDevPID(xnum, pdevid)
            bufstring = ""
            ' All eight bytes are decoded, so an id matches only when the whole buffer reads as
            ' exactly one of the listed strings.
            bufstring = System.Text.Encoding.GetEncoding("gb2312").GetString(pdevid)
            If bufstring = "0c456366" Or bufstring = "01456366" Or bufstring = "0c456340" Or bufstring = "0ac83370" Or bufstring = "0ac83420" _
            Or bufstring = "05daf066" Or bufstring = "1b170512" Or bufstring = "1b170209" Or bufstring = "1b176684" _
            Or bufstring = "1b176685" Or bufstring = "1b17_685" Or bufstring = "05daf067" Or bufstring = "00cc00bb" Or bufstring = "0edc3080" Or bufstring = "090c5640" Or bufstring = "05a39230" Then
                Return True
            ElseIf bufstring = "08170909" Then
                Return True
            ElseIf bufstring = "1bcf2289" Then
                Return True
            End If
        Next xnum
        Return False
    End Function
    ''' <summary>
    ''' When goflag is set, it passes the frame at ptr to the rora0, rora90, rora180 or rora270
    ''' routine matching 翻转角度, with bufo as output, then queues 主头数据处理 with BeginInvoke; an angle
    ''' outside those four leaves bufo untouched but still queues the handler.
    ''' </summary>
    Sub callback_do(ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
        If goflag = True Then
            If 翻转角度 = 0 Then rora0(ptr, ww, hh, bufo)
            If 翻转角度 = 90 Then rora90(ptr, ww, hh, bufo)
            If 翻转角度 = 180 Then rora180(ptr, ww, hh, bufo)
            If 翻转角度 = 270 Then rora270(ptr, ww, hh, bufo)
            Me.BeginInvoke(New EventHandler(AddressOf 主头数据处理), Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Runs later on the form's thread, so it processes bufo as it stands then, which may already
    ''' hold a newer frame from callback_do.
    ''' </summary>
    Public Sub 主头数据处理(ByVal sender As System.Object, ByVal e As System.EventArgs)
        主头处理(bufo, 0)
    End Sub

    Public Sub 纸张检测()
        ' 数据复制 loops for good, so it runs on a background thread of its own, not the UI thread.
        Dim copyThread As New Thread(Sub() 数据复制(Me, EventArgs.Empty)) With {.IsBackground = True}
        copyThread.Start()
    End Sub
    Public Sub 数据复制(ByVal sender As System.Object, ByVal e As System.EventArgs)
        While 1
            Thread.Sleep(5000)
        End While
    End Sub
    ''' <summary>
    ''' Compares CMP_SRC with CMP_BUF only when CheckPaper returns 0. From an unsteady state, two
    ''' non-negative CompareBuf2 results in a row bring SteadyCount2 to 2, set isSteady2, reset the
    ''' count and call ManualFocus once; later steady frames keep counting but cannot refocus until
    ''' a negative result clears isSteady2.
    ''' </summary>
    Sub CheckPaperAndFocus()
        If CheckPaper(CMP_SRC, ImgWidth, ImgHeight) = 0 Then
            RangeValue = 80
            If CompareBuf2(CMP_SRC, CMP_BUF, ImgWidth, ImgHeight, xcValue, RangeValue) < 0 Then  'nRangeValue参数可以在AR8200初始化的时候调整
                ' SteadyCount2 is not reset here, so a count left from earlier steady frames can
                ' trigger ManualFocus on the very next non-negative result.
                isSteady2 = False
            Else
                SteadyCount2 = SteadyCount2 + 1
                '通常需要多压缩几帧之后再判断是否稳定
                If (SteadyCount2 > 1) AndAlso (isSteady2 = False) Then
                    isSteady2 = True
                    SteadyCount2 = 0      '压缩帧计数复位，准备下次计数
                    ManualFocus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only while isOpenMainCam is True. FocuCount * 400 &lt; 600000 holds while FocuCount is
    ''' below 1500, so the first 1500 ticks each run the check. On the tick where FocuCount goes
    ''' from 1499 to 1500 both tests pass and the check runs twice. CcFocuCount then allows three
    ''' calls in all, at values 0, 1 and 2, before checks stop.
    ''' </summary>
    Private Sub TimerFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFocus.Tick
        If isOpenMainCam = True Then
            If FocuCount * 400 < 600000 Then CheckPaperAndFocus()
            FocuCount = FocuCount + 1
            If FocuCount * 400 >= 600000 Then
                If CcFocuCount < 3 Then CheckPaperAndFocus()
                CcFocuCount = CcFocuCount + 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' 副头函数
    ''' </summary>
    Sub callback_do2(ByVal ptr2 As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
        ' Follows the same path as callback_do for the secondary head: rora picks the routine,
        ' bufo2 receives the output and 副头数据处理 is queued on the form's thread.
        If goflag2 = True Then
            If rora = 0 Then rora0(ptr2, ww, hh, bufo2)
            If rora = 90 Then rora90(ptr2, ww, hh, bufo2)
            If rora = 180 Then rora180(ptr2, ww, hh, bufo2)
            If rora = 270 Then rora270(ptr2, ww, hh, bufo2)
            Me.BeginInvoke(New EventHandler(AddressOf 副头数据处理), Me, EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' 副头
    ''' </summary>
    Public Sub 副头数据处理(ByVal sender As System.Object, ByVal e As System.EventArgs)
        副头处理(bufo2, 0)
    End Sub

    ''' <summary>
    ''' Fills a three-bytes-per-pixel buffer with GetData_fast and passes it to QrCodeRead. The
    ''' bytes before the first zero in resultBuf are decoded as gb2312, and any text found is
    ''' appended with a timestamp to 二维码识别结果.txt on the desktop.
    ''' </summary>
    Public Function GetQRString(ByVal inputImage As Bitmap) As String
        Dim resultBuf() As Byte, imageBuf() As Byte
        Dim resultLen As Integer, idx As Integer
        Dim result As String = ""
        ' ReDim takes an upper bound, so resultBuf has 2049 bytes; only the first 2048 are
        ' searched, and if none is zero, resultLen stays 0 and the empty string is returned.
        ReDim resultBuf(2048)
        ' Width*Height*3+1 bytes; a 100 by 50 image gives 15001.
        ReDim imageBuf(inputImage.Width * inputImage.Height * 3)
        GetData_fast(inputImage, imageBuf)
        QrCodeRead(imageBuf, inputImage.Width, inputImage.Height, resultBuf)
        For idx = 0 To 2047
            If resultBuf(idx) = 0 Then
                resultLen = idx
                Exit For
            End If
        Next
        Dim strBytes() As Byte
        If resultLen > 0 Then
            ReDim strBytes(resultLen - 1)
            Dim writer As System.IO.StreamWriter
            For idx = 0 To resultLen - 1
                strBytes(idx) = resultBuf(idx)
            Next
            result = System.Text.Encoding.GetEncoding("gb2312").GetString(strBytes)
            writer = System.IO.File.AppendText(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & IO.Path.DirectorySeparatorChar & "二维码识别结果.txt")
            writer.Write(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf & result & vbCrLf & vbCrLf)
            writer.Close()
        End If
        ReDim imageBuf(0)
        ReDim strBytes(0)
        Return result
    End Function

    ''' <summary>
    ''' Lets skRecogBarcodeImage fill resultBuf from the raw image at imgptr, decodes the bytes
    ''' before the first zero as gb2312 and keeps only the text before the last colon, so "abc:def"
    ''' comes back as "abc". A leading zero, or no zero in the first 1024 bytes, yields an empty
    ''' string.
    ''' </summary>
    Public Function GetBarCode(ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer) As String
        Dim resultBuf() As Byte
        Dim resultLen As Integer, idx As Integer
        Dim result As String = ""
        ReDim resultBuf(1024)
        For clearIdx As Integer = 0 To 1023
            resultBuf(clearIdx) = 0
        Next
        skRecogBarcodeImage(imgptr, ww, hh, resultBuf)
        For idx = 0 To 1023
            If resultBuf(idx) = 0 Then
                resultLen = idx
                Exit For
            End If
        Next
        If resultLen > 0 Then
            Dim sepPos As Integer
            Dim strBytes(resultLen - 1) As Byte
            For idx = 0 To resultLen - 1
                strBytes(idx) = resultBuf(idx)
            Next
            result = System.Text.Encoding.GetEncoding("gb2312").GetString(strBytes)
            sepPos = result.LastIndexOf(":")
            result = result.Substring(0, sepPos)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Locks a copy of the image in its own pixel format and copies Stride*Height bytes out. The
    ''' first three bytes of each four-byte group go to consecutive triples of ibuf, so four bytes
    ''' per pixel are expected. The caller's array is filled in place because outBuf refers to the
    ''' same array.
    ''' </summary>
    Private Sub GetData_fast(ByVal inputImage As Image, ByVal ibuf() As Byte)
        Dim bmpData As BitmapData
        Dim byteCount As Integer, imgHeight As Integer
        Dim bmp As Bitmap
        Dim scanPtr As IntPtr
        Dim rect As Rectangle
        Dim rawBytes() As Byte
        Dim outBuf() As Byte = ibuf
        ' Working on a new Bitmap leaves inputImage unlocked and unchanged.
        bmp = New Bitmap(inputImage)
        Dim imgWidth As Integer = bmp.Width
        imgHeight = bmp.Height
        rect = New Rectangle(0, 0, imgWidth, imgHeight)
        bmpData = bmp.LockBits(rect, ImageLockMode.ReadWrite, bmp.PixelFormat)
        scanPtr = bmpData.Scan0
        byteCount = bmpData.Stride * imgHeight
        ReDim rawBytes(byteCount - 1)
        System.Runtime.InteropServices.Marshal.Copy(scanPtr, rawBytes, 0, byteCount)
        Dim pixel As Integer = 0
        For pos As Integer = 0 To rawBytes.Length - 4 Step 4
            outBuf(pixel * 3) = rawBytes(pos)
            outBuf(pixel * 3 + 1) = rawBytes(pos + 1)
            outBuf(pixel * 3 + 2) = rawBytes(pos + 2)
            pixel = pixel + 1
        Next
        bmp.UnlockBits(bmpData)
        bmp.Dispose()
        ibuf = outBuf
    End Sub

    ''' <summary>
    ''' Saves the image as BMP bytes and asks GetDirectionFromBMP for a code, then undoes the
    ''' reported turn: 1 rotates by 270 degrees, 2 by 180 and 3 by 90, each drawn onto a new bitmap
    ''' of matching size. Any other code returns the image as given. RotateFlip acts on inputImage
    ''' itself, so the caller's bitmap is turned as well.
    ''' </summary>
    Private Function CheckDirection(ByVal inputImage As Bitmap) As Object
        Dim direction As Integer
        ' Images of 5038848 pixels or more are halved in each direction before detection; the
        ' rotation is still applied to the full image. CInt rounds half to even, so a width of 101
        ' becomes 50.
        If inputImage.Width * inputImage.Height >= 5038848 Then
            Dim bmpBytes() As Byte
            Dim halfGraphics As Graphics
            Dim ms As System.IO.MemoryStream
            Dim halfBmp As New Bitmap(CInt(inputImage.Width / 2), CInt(inputImage.Height / 2))
            halfGraphics = Graphics.FromImage(halfBmp)
            halfGraphics.DrawImage(inputImage, 0, 0, halfBmp.Width, halfBmp.Height)
            halfGraphics.Dispose()
            ReDim bmpBytes(0)
            ms = New System.IO.MemoryStream()
            halfBmp.Save(ms, ImageFormat.Bmp)
            bmpBytes = ms.ToArray()
            ms.Close()
            ms.Dispose()
            direction = GetDirectionFromBMP(bmpBytes)
            halfBmp.Dispose()
            ReDim bmpBytes(0)
        Else
            Dim fullBytes(0) As Byte
            Dim fullStream As New System.IO.MemoryStream()
            inputImage.Save(fullStream, ImageFormat.Bmp)
            fullBytes = fullStream.ToArray()
            fullStream.Close()
            fullStream.Dispose()
            direction = GetDirectionFromBMP(fullBytes)
            ReDim fullBytes(0)
        End If
        If direction <> 0 Then
            If direction = 1 Then
                Dim g270 As Graphics
                Dim bmp270 As New Bitmap(inputImage.Height, inputImage.Width)
                g270 = Graphics.FromImage(bmp270)
                inputImage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                g270.DrawImage(inputImage, 0, 0)
                g270.Dispose()
                inputImage = CType(bmp270.Clone(), Bitmap)
                bmp270.Dispose()
            ElseIf direction = 2 Then
                Dim g180 As Graphics
                Dim bmp180 As New Bitmap(inputImage.Width, inputImage.Height)
                g180 = Graphics.FromImage(bmp180)
                inputImage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                g180.DrawImage(inputImage, 0, 0)
                g180.Dispose()
                inputImage = CType(bmp180.Clone(), Bitmap)
                bmp180.Dispose()
            ElseIf direction = 3 Then
                Dim g90 As Graphics
                Dim bmp90 As New Bitmap(inputImage.Height, inputImage.Width)
                g90 = Graphics.FromImage(bmp90)
                inputImage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                g90.DrawImage(inputImage, 0, 0)
                g90.Dispose()
                inputImage = CType(bmp90.Clone(), Bitmap)
                bmp90.Dispose()
            End If
        End If
        Return inputImage
    End Function

    ''' <summary>
    ''' Builds a 256-entry grayscale palette where entry n is (n, n, n). The Palette property
    ''' returns a copy, so it stays usable after the one-pixel bitmap is disposed.
    ''' </summary>
    Private Function GetPalette() As ColorPalette
        Dim bmp As New Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
        Dim palette As ColorPalette = bmp.Palette
        For idx As Integer = 0 To 255
            palette.Entries(idx) = Color.FromArgb(idx, idx, idx)
        Next
        bmp.Dispose()
        Return palette
    End Function

    ''' <summary>
    ''' Fits the image, centred and with its aspect ratio kept, onto a transparent 100 by 75 canvas;
    ''' images smaller than that in both directions keep their size. Example: 400 by 200 has ratio
    ''' 2, not below 4/3, so it becomes 100 by 50 at offsetY CInt(12.5) = 12; 300 by 400 has ratio
    ''' 0.75, so it becomes 56 by 75 at offsetX 22.
    ''' </summary>
    Private Function GenThumbnail(ByVal bmp As Bitmap) As Bitmap
        Dim thumbH As Integer, thumbW As Integer
        Dim thumbGraphics As Graphics
        Dim srcH As Integer, srcW As Integer
        Dim thumb As Bitmap
        Dim offsetX As Integer
        srcW = bmp.Width
        srcH = bmp.Height
        thumbW = 100
        thumbH = 75
        offsetX = 0
        Dim offsetY As Integer = 0
        If srcW < 100 And srcH < 75 Then
            thumbW = srcW
            thumbH = srcH
        ElseIf srcW / srcH < 4 / 3 Then
            thumbH = 75
            thumbW = CInt(75 * (srcW / srcH))
        Else
            thumbW = 100
            thumbH = CInt(100 * (srcH / srcW))
        End If
        offsetY = CInt((75 - thumbH) / 2)
        offsetX = CInt((100 - thumbW) / 2)
        thumb = New Bitmap(100, 75)
        thumbGraphics = Graphics.FromImage(thumb)
        thumbGraphics.Clear(Color.Transparent)
        thumbGraphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        thumbGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        thumbGraphics.DrawImage(bmp, New Rectangle(offsetX, offsetY, thumbW, thumbH), New Rectangle(0, 0, srcW, srcH), GraphicsUnit.Pixel)
        thumbGraphics.Dispose()
        Return thumb
    End Function

    ''' <summary>
    ''' Writes xbm as a JPEG at Config.图像质量 quality and h_dpi resolution to tempxx.jpg in the
    ''' Personal folder. It then makes a one-page PDF at savePdfPath through pdf_start, pdf_addPage
    ''' and pdf_end, passing paths as gb2312 bytes, and deletes the temporary file.
    ''' </summary>
    Private Sub 导出PDF函数(ByVal savePdfPath As String, ByVal xbm As Bitmap)
        Dim codec As ImageCodecInfo
        Dim codecs() As ImageCodecInfo
        Dim encParams As EncoderParameters
        Dim jpegCodec As ImageCodecInfo
        Dim pathBytes() As Byte, jpgBytes() As Byte
        ' 导出多页PDF函数 uses the same temporary name; each run writes it, adds it as a page and
        ' deletes it.
        Dim tempJpg As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & IO.Path.DirectorySeparatorChar & "tempxx.jpg"
        encParams = New EncoderParameters()
        encParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
        codecs = ImageCodecInfo.GetImageEncoders()
        jpegCodec = Nothing
        ' The loop keeps the last encoder whose MIME type is image/jpeg.
        For Each codec In codecs
            If codec.MimeType = "image/jpeg" Then
                jpegCodec = codec
            End If
        Next
        ' SetResolution changes xbm itself, so the caller's bitmap keeps h_dpi afterwards.
        xbm.SetResolution(h_dpi, h_dpi)
        xbm.Save(tempJpg, jpegCodec, encParams)
        pathBytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(savePdfPath)
        pdf_start(pathBytes)
        jpgBytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(tempJpg)
        pdf_addPage(jpgBytes)
        pdf_end()
        System.IO.File.Delete(tempJpg)
    End Sub

    ''' <summary>
    ''' Merges listPaths into one PDF named by the current time (yyyyMMddHHmmss) in the folder from
    ''' TextBox文件目录, skipping paths that do not exist. PdfEncrypt then runs on the result, and
    ''' unless CheckBox保留素材 is checked, the sources are deleted and 删除ToolStripMenuItem1_Click is
    ''' called.
    ''' </summary>
    Private Sub 导出多页PDF函数(ByVal listPaths As List(Of String))
        Dim timeStamp As String
        Dim pdfPathBytes() As Byte
        Dim pdfPath As String = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar
        timeStamp = Format(Now, "yyyyMMddHHmmss")
        pdfPath = pdfPath & timeStamp & ".pdf"
        pdfPathBytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(pdfPath)
        pdf_start(pdfPathBytes)
        Dim pageBytes() As Byte
        Dim pageBmp As Bitmap
        Dim tempBytes() As Byte
        Dim tempJpg As String
        Dim srcImg As Bitmap
        Dim codec As ImageCodecInfo
        Dim codecs() As ImageCodecInfo
        Dim encParams As EncoderParameters
        Dim jpegCodec As ImageCodecInfo
        For idx As Integer = 0 To listPaths.Count - 1
            If System.IO.File.Exists(listPaths(idx)) Then
                ' Only names ending in exactly "jpg" go straight to pdf_addPage; anything else,
                ' such as "page.jpeg" or a PNG, is redrawn and re-encoded to the temporary JPEG
                ' first.
                If Strings.Right(listPaths(idx), 3) = "jpg" Then
                    pageBytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(listPaths(idx))
                    pdf_addPage(pageBytes)
                Else
                    tempJpg = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & IO.Path.DirectorySeparatorChar & "tempxx.jpg"
                    ' The file is read whole into a memory stream, which the image keeps while it is drawn.
                    srcImg = CType(Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(listPaths(idx))), False), Bitmap)
                    ' A new Bitmap of this size is 32-bit ARGB whatever the source format, so
                    ' every page goes to the JPEG encoder in one format.
                    pageBmp = New Bitmap(srcImg.Width, srcImg.Height)
                    Using pageGraphics As Graphics = Graphics.FromImage(pageBmp)
                        pageGraphics.DrawImage(srcImg, 0, 0, srcImg.Width, srcImg.Height)
                        encParams = New EncoderParameters()
                        encParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
                        codecs = ImageCodecInfo.GetImageEncoders()
                        jpegCodec = Nothing
                        For Each codec In codecs
                            If codec.MimeType = "image/jpeg" Then
                                jpegCodec = codec
                            End If
                        Next
                        pageBmp.SetResolution(h_dpi, h_dpi)
                        pageBmp.Save(tempJpg, jpegCodec, encParams)
                    End Using
                    tempBytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(tempJpg)
                    pdf_addPage(tempBytes)
                    ' Deleting right after pdf_addPage frees the temporary name for the next page.
                    System.IO.File.Delete(tempJpg)
                    pageBmp.Dispose()
                    srcImg.Dispose()
                End If
            End If
        Next
        ' The document is closed with pdf_end before its path is handed to PdfEncrypt.
        pdf_end()
        PdfEncrypt(pdfPath)
        If Not CheckBox保留素材.Checked Then
            ' Every listed path is deleted, including ones skipped above; File.Delete does not
            ' throw for a file that does not exist.
            For delIdx As Integer = 0 To listPaths.Count - 1
                System.IO.File.Delete(listPaths(delIdx))
            Next
        End If
        If Not CheckBox保留素材.Checked Then
            删除ToolStripMenuItem1_Click(Nothing, Nothing)
        End If
        MsgBox("合并完成！文件位置：" & pdfPath, MsgBoxStyle.OkOnly)
    End Sub
End Class

Imports System.Text.RegularExpressions

Public Class CaptureModeTests
    Inherits ScanHost

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE", Nothing)
    End Sub

    ' Presses a button and waits until the list gains n items; returns the last one's path.
    Private Function Shots(ByVal button As Button, ByVal presses As Integer, Optional ByVal items As Integer = 1) As String
        Dim count = scan.ListView1.Items.Count
        For i = 1 To presses
            button.PerformClick()
            WaitFor(Function() Not CBool(Field("OtherType_Capture")) AndAlso Not CBool(Field("isGetBmp")))
            WaitFor(Function() False, 300)
        Next
        Assert.True(WaitFor(Function() scan.ListView1.Items.Count >= count + items), "nothing listed")
        Return scan.ListView1.Items(scan.ListView1.Items.Count - 1).Name
    End Function

    ' Two photos merged vertically and four horizontally each give one file.
    <Fact>
    Public Sub MergedPhotosGiveOneFile()
        StartScan()
        NewSaveFolder()
        scan.CheckBox图像合并.Checked = True
        Assert.Equal("合并拍照", scan.Button主头拍照.Text)
        Using merged = Image.FromFile(Shots(scan.Button主头拍照, 2))
            Assert.Equal(New Size(2000, 3200), merged.Size)
        End Using
        Assert.Equal("合并完成", Global.Scan.My.MyProject.Forms.ImagesJoin.Label1.Text)
        scan.CheckBoxFour.Checked = True
        scan.CheckBox水平.Checked = True
        Using merged = Image.FromFile(Shots(scan.Button主头拍照, 4))
            Assert.Equal(New Size(8000, 1600), merged.Size)
        End Using
        ' Switched to two after three of four shots: the fourth ends the round, then two merge.
        Shots(scan.Button主头拍照, 3, 0)
        scan.CheckBoxTwo.Checked = True
        Using merged = Image.FromFile(Shots(scan.Button主头拍照, 3))
            Assert.Equal(New Size(4000, 1600), merged.Size)
        End Using
        scan.CheckBox垂直.Checked = True
        scan.CheckBox图像合并.Checked = False
    End Sub

    ' 图像合并函数 centres unequal photos on the widest (vertical) or tallest (horizontal).
    <Fact>
    Public Sub UnequalPhotosAreMergedToTheLargerSide()
        StartScan()
        NewSaveFolder()
        SetField("mergeCount", 2)
        For Each direction In {0, 1}
            SetField("oneBmp", New Bitmap(100, 50))
            SetField("twoBmp", New Bitmap(80, 70))
            SetField("mergeDire", direction)
            Run("图像合并函数")
            Using merged = Image.FromFile(scan.ListView1.Items(scan.ListView1.Items.Count - 1).Name)
                Assert.Equal(If(direction = 0, New Size(100, 120), New Size(180, 70)), merged.Size)
            End Using
        Next
    End Sub

    ' A shot with no card in view counts no side; then two shots give one JPEG of both sides,
    ' shown in IdCardDlg, and printed once.
    <Fact>
    Public Sub IdCardSidesAreStackedAndPrinted()
        CameraSees(Sub(g)
                       g.Clear(Color.FromArgb(110, 110, 110))
                       g.FillRectangle(Brushes.White, 800, 600, 4, 4)
                   End Sub)
        StartScan()
        NewSaveFolder()
        scan.Bt_IDCard.PerformClick()
        Assert.True(WaitFor(Function() Not CBool(Field("OtherType_Capture")) AndAlso Not CBool(Field("isGetBmp"))))
        CameraSees(Sub(g)
                       g.Clear(Color.FromArgb(110, 110, 110))
                       g.FillRectangle(Brushes.White, 500, 300, 600, 400)
                   End Sub)
        WaitFor(Function() False, 1000)
        scan.isPrintIdCardImage = True
        Dim printed = PrintedFiles()
        Dim both = Shots(scan.Bt_IDCard, 2)
        Assert.Equal(0, CInt(Field("takePhotoCount")))
        Assert.True(Global.Scan.My.MyProject.Forms.IdCardDlg.PictureBox1.BackgroundImage.Width > 0)
        Using sides = Image.FromFile(both)
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, sides.RawFormat.Guid)
            Assert.InRange(sides.Height, 780, 800)
        End Using
        Assert.True(WaitFor(Function() PrintedFiles() = printed + 1, 120000), "nothing printed")
        scan.isPrintIdCardImage = False
    End Sub

    ' Document mode saves the cropped, straightened page; copy mode also prints it once.
    <Fact>
    Public Sub DocumentAndCopyModes()
        StartScan()
        NewSaveFolder()
        Using page = Image.FromFile(Shots(scan.Bt_Document, 1))
            Assert.InRange(page.Width, 860, 900)
        End Using
        Dim printed = PrintedFiles()
        Using page = Image.FromFile(Shots(scan.Button打印, 1))
            Assert.InRange(page.Height, 880, 920)
        End Using
        Assert.True(WaitFor(Function() PrintedFiles() = printed + 1, 120000), "nothing printed")
        WaitFor(Function() False, 2000)
        Assert.Equal(printed + 1, PrintedFiles())
    End Sub

    ' A single PDF has one page; three multi-PDF shots and finish give three pages; with
    ' encryption on the PDF needs the typed password.
    <Fact>
    Public Sub SingleMultiAndEncryptedPdf()
        StartScan()
        NewSaveFolder()
        Assert.Equal(1, PdfPages(Shots(scan.Bt_SinglePDF, 1)))
        Dim multi = Shots(scan.Bt_MultiPDF, 3)
        Assert.True(WaitFor(Function() CInt(Field("thePdfCount")) = 3))
        scan.CheckBoxPDF加密.Checked = True
        AnswerDialog(Of Global.Scan.InputPassword)("secret")
        Global.Scan.My.MyProject.Forms.MultiPDFDlg.Button完成.PerformClick()
        Assert.False(Global.Scan.My.MyProject.Forms.MultiPDFDlg.Visible)
        Assert.Null(PdfPages(multi))
        Assert.Equal(3, PdfPages(multi, "secret"))
        Assert.Null(PdfPages(multi, "master"))
        Dim permissions = Regex.Match(File.ReadAllText(multi, Text.Encoding.GetEncoding(28591)), "/P (-?\d+)").Groups.Item(1).Value
        Assert.Equal(0, CInt(permissions) And 4)
        scan.CheckBoxPDF加密.Checked = False
    End Sub

    ' Barcode mode names the file after the barcode, a repeat gets _1, and a page without
    ' one gets the time to the millisecond.
    <Fact>
    Public Sub BarcodeModeNamesFilesAfterTheBarcode()
        Using code = ToolImage("zint", "-b 20 --scale=3 -d ABC-12345")
            CameraSees(Sub(g) g.DrawImage(code, 500, 400))
        End Using
        StartScan()
        NewSaveFolder()
        Assert.Equal("ABC-12345.jpg", Path.GetFileName(Shots(scan.Bt_BarCode, 1)))
        Assert.Equal("ABC-12345_1.jpg", Path.GetFileName(Shots(scan.Bt_BarCode, 1)))
        ' Each barcode keeps its count: ABC-12345 after another code is ABC-12345_2.
        Using code = ToolImage("zint", "-b 20 --scale=3 -d XYZ-9")
            CameraSees(Sub(g) g.DrawImage(code, 500, 400))
        End Using
        WaitFor(Function() False, 1000)
        Assert.Equal("XYZ-9.jpg", Path.GetFileName(Shots(scan.Bt_BarCode, 1)))
        Using code = ToolImage("zint", "-b 20 --scale=3 -d ABC-12345")
            CameraSees(Sub(g) g.DrawImage(code, 500, 400))
        End Using
        WaitFor(Function() False, 1000)
        Assert.Equal("ABC-12345_2.jpg", Path.GetFileName(Shots(scan.Bt_BarCode, 1)))
        ' Two pages without a barcode in a row get names of their own.
        CameraSees(Sub(g) Return)
        WaitFor(Function() False, 1000)
        Dim unread = {Shots(scan.Bt_BarCode, 1), Shots(scan.Bt_BarCode, 1)}
        Assert.NotEqual(unread(0), unread(1))
        Assert.Equal("", scan.GetBarCode(Field("bufo"), 16, 16))
    End Sub

    ' With QR on, the qr window shows the code's text and the desktop file gains it.
    <Fact>
    Public Sub QrCodeIsShownAndKept()
        Using code = ToolImage("qrencode", "-s 8 你好，二维码")
            CameraSees(Sub(g) g.DrawImage(code, 600, 400))
        End Using
        Dim results = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "二维码识别结果.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(results))
        File.Delete(results)
        StartScan()
        NewSaveFolder()
        scan.CheckBoxQR.Checked = True
        Shots(scan.Button主头拍照, 1)
        Assert.Equal("你好，二维码", Global.Scan.My.MyProject.Forms.qr.TextBox1.Text)
        Assert.Contains("你好，二维码", File.ReadAllText(results))
        Assert.Contains(DateTime.Now.ToString("yyyy-MM-dd HH:"), File.ReadAllText(results))
        scan.CheckBoxQR.Checked = False
        Using blank As New Bitmap(64, 64)
            Assert.Equal("", scan.GetQRString(blank))
        End Using
    End Sub

    ' Lines of text turned by angle about (x, y): a turned page as the camera sees it.
    Private Shared Function TurnedText(ByVal x As Integer, ByVal y As Integer, ByVal angle As Integer, ByVal size As Integer, ByVal lines As Integer, ByVal left As Integer, ByVal spacing As Integer) As Action(Of Graphics)
        Return Sub(g)
                   g.TranslateTransform(x, y)
                   g.RotateTransform(angle)
                   Using font As New Font("DejaVu Sans", size)
                       For line = 0 To lines - 1
                           g.DrawString("The quick brown fox jumps over the lazy dog " & line, font, Brushes.Black, left, 40 + line * spacing)
                       Next
                   End Using
               End Sub
    End Function

    ' With the direction check on, a page turned 90 degrees is saved upright (the page fills
    ' the view: Tesseract's orientation detection gives up on a page surrounded by dark desk).
    <Fact>
    Public Sub TurnedPageIsSavedUpright()
        CameraSees(TurnedText(1300, 100, 90, 30, 15, 30, 60), 255)
        StartScan()
        NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.CheckBoxDir.Checked = True
        Using page = Image.FromFile(Shots(scan.Button主头拍照, 1))
            Assert.Equal(New Size(1600, 2000), page.Size)
        End Using
        scan.CheckBoxDir.Checked = False
    End Sub

    ' Document mode turns an upside-down page upright: its lines, at the top of the
    ' page, end up in the top half.
    <Fact>
    Public Sub DocumentModeTurnsAnUpsideDownPage()
        CameraSees(TurnedText(1300, 1100, 180, 24, 10, 40, 45))
        StartScan()
        NewSaveFolder()
        Using page As New Bitmap(Shots(scan.Bt_Document, 1))
            Dim dark = Function(top As Integer) Enumerable.Range(0, page.Height \ 8).Sum(Function(y) Enumerable.Range(0, page.Width \ 4).Count(Function(x) page.GetPixel(x * 4, top + y * 4).R < 100))
            Assert.True(dark(0) > 2 * dark(page.Height \ 2), "the lines are not at the top")
        End Using
    End Sub

    ' Each finished multi-page PDF advances the counter, so two of them and a single PDF give
    ' three files.
    <Fact>
    Public Sub EachMultiPagePdfGetsItsOwnFile()
        StartScan()
        Dim folder = NewSaveFolder()
        For i = 1 To 2
            Shots(scan.Bt_MultiPDF, 1)
            Global.Scan.My.MyProject.Forms.MultiPDFDlg.Button完成.PerformClick()
        Next
        Shots(scan.Bt_SinglePDF, 1)
        Assert.Equal(3, Directory.GetFiles(folder, "*.pdf").Length)
    End Sub

    ' The watermark set in the WaterMark window is drawn in its colour at the place its
    ' offsets give, and not without it.
    <Fact>
    Public Sub WatermarkIsDrawnWhereItsOffsetsSay()
        StartScan()
        NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.TabControl1.SelectedTab = scan.TabPage2
        scan.Button配水印.PerformClick()
        Dim window = Global.Scan.My.MyProject.Forms.WaterMark
        WaitFor(Function() False, 300)
        window.TextBox内容.Text = "MARK"
        window.ComboBox颜色.SelectedIndex = 2
        window.NumericUpDown透明度.Value = 255
        window.NumericUpDown字号.Value = 60
        window.NumericUpDownX.Value = 100
        window.NumericUpDownY.Value = 100
        window.Button确定.PerformClick()
        scan.CheckBox打水印.Checked = True
        Using photo = New Bitmap(Shots(scan.Button主头拍照, 1))
            Assert.True(RedPixels(photo, New Rectangle(0, 0, 300, 150)) > 50)
            Assert.Equal(0, RedPixels(photo, New Rectangle(1700, 1450, 300, 150)))
        End Using
        scan.CheckBox打水印.Checked = False
        Using photo = New Bitmap(Shots(scan.Button主头拍照, 1))
            Assert.Equal(0, RedPixels(photo, New Rectangle(0, 0, 300, 150)))
        End Using
    End Sub

    Private Shared Function RedPixels(ByVal photo As Bitmap, ByVal area As Rectangle) As Integer
        Dim count = 0
        For y = area.Top To area.Bottom - 1 Step 2
            For x = area.Left To area.Right - 1 Step 2
                Dim c = photo.GetPixel(x, y)
                If c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60 Then count += 1
            Next
        Next
        Return count
    End Function

    ' ConfigWaterMark: offsets 0 put the text 5 pixels from the bottom-right corner, 100 at the
    ' top-left; the time line goes under the text.
    <Fact>
    Public Sub WatermarkPlacement()
        scan = Global.Scan.My.MyProject.Forms.Scan
        scan.mWaterMark = New Global.Scan.Scan.Mywatermark With {.水印内容 = "MARK", .colorIndex = 2, .alpa = 255, .fontsize = 40}
        Using photo = scan.ConfigWaterMark(New Bitmap(800, 600))
            Assert.Equal(0, RedPixels(photo, New Rectangle(0, 0, 400, 300)))
            Assert.True(RedPixels(photo, New Rectangle(500, 500, 300, 100)) > 20)
        End Using
        scan.mWaterMark.offsetX = 100
        scan.mWaterMark.offsetY = 100
        scan.mWaterMark.isAddTime = True
        Using photo = scan.ConfigWaterMark(New Bitmap(800, 600))
            Assert.True(RedPixels(photo, New Rectangle(0, 0, 200, 60)) > 20)
            Assert.True(RedPixels(photo, New Rectangle(0, 70, 300, 60)) > 20)
            Assert.Equal(0, RedPixels(photo, New Rectangle(500, 400, 300, 200)))
        End Using
        scan.Dispose()
    End Sub
End Class

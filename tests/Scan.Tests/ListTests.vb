Public Class ListTests
    Inherits ScanHost

    Private ReadOnly shellLog As String = Path.GetTempFileName()

    Public Sub New()
        Environment.SetEnvironmentVariable("SHELL32_LOG", shellLog)
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("SHELL32_LOG", Nothing)
    End Sub

    Private Sub SelectItems(ParamArray ByVal indexes() As Integer)
        scan.ListView1.SelectedItems.Clear()
        For Each i In indexes
            scan.ListView1.Items(i).Selected = True
        Next
    End Sub

    ' Each menu entry acts on the listed file.
    <Fact>
    Public Sub MenuEntriesActOnTheListedFiles()
        StartScan()
        Dim folder = NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        Dim first = TakePhoto(), second = TakePhoto()
        SelectItems(0)
        scan.打开ToolStripMenuItem.PerformClick()
        Run("ListView1_DoubleClick", scan.ListView1, EventArgs.Empty)
        scan.属性ToolStripMenuItem.PerformClick()
        Dim shell = File.ReadAllLines(shellLog)
        Assert.Equal({"xdg-open " & first, "xdg-open " & first, "properties " & first}, shell)

        ' Copy takes every selected file; rename edits the first of them.
        SelectItems(0, 1)
        scan.复制ToolStripMenuItem.PerformClick()
        Assert.Equal({first, second}, CType(Clipboard.GetDataObject().GetData("FileNameW"), String()))

        scan.重命名ToolStripMenuItem.PerformClick()
        Run("ListView1_AfterLabelEdit", scan.ListView1, New LabelEditEventArgs(0, "renamed.bmp"))
        Dim renamed = Path.Combine(folder, "renamed.bmp")
        Assert.True(File.Exists(renamed) AndAlso File.Exists(second))
        Assert.Equal(renamed, scan.ListView1.Items(0).Name)
        scan.ListView1.Items(0).Text = "renamed.bmp"
        For Each refused In {"a?b", Path.GetFileName(second)}
            ' An existing name is refused with a message box.
            Dim closed = If(refused = "a?b", Function() True, CloseNextWindow())
            scan.重命名ToolStripMenuItem.PerformClick()
            scan.ListView1.Items(0).Text = refused
            Run("ListView1_AfterLabelEdit", scan.ListView1, New LabelEditEventArgs(0, refused))
            Run("ListView1_MouseMove", scan.ListView1, New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0))
            Assert.Equal("renamed.bmp", scan.ListView1.Items(0).Text)
            Assert.True(File.Exists(renamed) AndAlso File.Exists(second))
            Assert.True(closed())
        Next

        scan.ToolStripMenuItem全选.PerformClick()
        Assert.Equal(2, scan.ListView1.SelectedItems.Count)

        ' Two selected files print on a page each.
        Dim printed = PrintedFiles()
        AnswerCommonDialog(scan.PrintDialog1, "accept_button", Sub() Return)
        scan.ToolStripMenuItem1.PerformClick()
        Assert.True(WaitFor(Function() PrintedFiles() = printed + 1, 120000), "nothing printed")
        Assert.True(WaitFor(Function() PdfPages(Directory.GetFiles(PrintFolder(), "*.pdf").OrderBy(Function(f) File.GetLastWriteTime(f)).Last()).GetValueOrDefault() = 2, 10000), "not a page each")

        ' A preview adds no second PrintPage handler.
        For i = 1 To 2
            Dim previewed = CloseNextWindow()
            scan.ToolStripMenuItem2.PerformClick()
            Assert.True(previewed())
        Next
        Dim printPage = CType(GetType(Printing.PrintDocument).GetField("PrintPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(scan.PrintDocument1), [Delegate])
        Assert.Single(printPage.GetInvocationList())

        SelectItems(1)
        scan.删除ToolStripMenuItem.PerformClick()
        Assert.False(File.Exists(second))
        Assert.Equal(1, scan.ListView1.Items.Count)
        Assert.Equal(1, scan.ImageList1.Images.Count)
    End Sub

    ' After a delete each remaining photo keeps its own thumbnail.
    <Fact>
    Public Sub DeleteKeepsEachThumbnail()
        StartScan()
        NewSaveFolder()
        For i = 1 To 4
            TakePhoto()
        Next
        SelectItems(1)
        scan.删除ToolStripMenuItem.PerformClick()
        Assert.Equal({0, 1, 2}, scan.ListView1.Items.Cast(Of ListViewItem)().Select(Function(item) item.ImageIndex))
    End Sub

    ' Pictures to load, export and print: two BMPs, a PNG, a GIF and a TIFF named .tiff.
    Private Function Pictures(ByVal folder As String) As String()
        Dim files = {"a.bmp", "b.bmp", "c.png", "d.gif", "e.tiff"}.Select(Function(n) Path.Combine(folder, n)).ToArray()
        For i = 0 To files.Length - 1
            Using picture As New Bitmap(400 + i * 100, 300)
                Using g = Graphics.FromImage(picture)
                    g.Clear(Color.FromArgb(50 * i, 100, 200))
                End Using
                picture.Save(files(i), {Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Png, Imaging.ImageFormat.Gif, Imaging.ImageFormat.Tiff}(i))
            End Using
        Next
        Return files
    End Function

    ' Loaded pictures are listed; the PDF export takes the BMPs, PNG and TIFF (not the GIF) as
    ' one PDF and, without 保留素材, deletes and unlists the selection; the TIFF export writes the
    ' TIFF and opens it, and says so when it fails (libgdiplus cannot add frames: SaveAdd is not
    ' implemented, so a TIFF of several pictures fails here).
    <Fact>
    Public Sub LoadAndExport()
        StartScan()
        Dim folder = NewSaveFolder()
        Dim files = Pictures(Path.Combine(folder))
        ' The picked files go into the dialog's list of names; closing its window must not count as
        ' Cancel.
        AnswerCommonDialog(scan.OpenFileDialog1, Nothing,
                           Sub()
                               DialogField(scan.OpenFileDialog1, "fileNames").SetValue(scan.OpenFileDialog1, files)
                               DialogField(scan.OpenFileDialog1, "disable_form_closed_event").SetValue(scan.OpenFileDialog1, True)
                           End Sub)
        scan.ButtonLoad.PerformClick()
        Assert.Equal(5, scan.ListView1.Items.Count)
        Assert.Equal(5, scan.ImageList1.Images.Count)
        Assert.Equal(files(2), scan.ListView1.Items(2).Name)

        SelectItems(0, 1, 2, 3)
        Dim failed = CloseNextWindow()
        scan.ButtonTIF.PerformClick()
        Assert.True(failed())
        Assert.DoesNotContain("xdg-open", File.ReadAllText(shellLog))
        SelectItems(1)
        scan.ButtonTIF.PerformClick()
        Dim tiff = Directory.GetFiles(folder, "*.tiff").Where(Function(f) f <> files(4)).OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
        Using frames = Image.FromFile(tiff)
            Assert.Equal(New Size(500, 300), frames.Size)
        End Using
        Assert.Contains("xdg-open " & tiff, File.ReadAllText(shellLog))

        scan.CheckBox保留素材.Checked = False
        SelectItems(0, 1, 2, 3, 4)
        CloseNextWindow()
        scan.ButtonPDF.PerformClick()
        Assert.Equal(4, PdfPages(Directory.GetFiles(folder, "*.pdf").Single()))
        Assert.False(File.Exists(files(0)) OrElse File.Exists(files(2)))
        Assert.Equal(0, scan.ListView1.Items.Count)
        scan.CheckBox保留素材.Checked = True
    End Sub

    ' SaveMultipage: one picture gives a one-frame TIFF.
    <Fact>
    Public Sub SingleTiffHasOneFrame()
        scan = Global.Scan.My.MyProject.Forms.Scan
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim tiff = Path.Combine(folder, "one.tiff")
        Assert.True(scan.SaveMultipage(New List(Of String) From {Pictures(folder)(0)}, tiff))
        Using frames = Image.FromFile(tiff)
            Assert.Equal(1, frames.GetFrameCount(Imaging.FrameDimension.Page))
        End Using
        scan.Dispose()
    End Sub

    ' A chosen folder becomes the save folder, empties the list, takes the next photo and
    ' is still the save folder after a restart.
    <Fact>
    Public Sub BrowsedFolderIsKept()
        StartScan()
        TakePhoto()
        Dim chosen = Path.Combine(Path.GetTempPath(), "chosen-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(chosen)
        scan.TabControl1.SelectedTab = scan.TabPage2
        AnswerCommonDialog(scan.FolderBrowserDialog1, "okButton", Sub() scan.FolderBrowserDialog1.SelectedPath = chosen)
        scan.Button浏览.PerformClick()
        Assert.Equal(chosen, scan.TextBox文件目录.Text)
        Assert.Equal(0, scan.ListView1.Items.Count)
        Assert.Equal(chosen, Path.GetDirectoryName(TakePhoto()))
        CloseScan()
        StartScan()
        Assert.Equal(chosen, scan.TextBox文件目录.Text)
    End Sub
End Class

Public Class PrintPageTests
    Inherits ScanHost

    ' PrintDocument1_PrintPage: "fit" scales a large picture to the page (turned to the page's
    ' orientation), "1:1" prints it at its size in inches from its DPI, centred. Mono's print
    ' Graphics draws a picture one unit per point, so there the sheet is the page in points.
    <Theory>
    <InlineData(2, False)>
    <InlineData(3, True)>
    Public Sub PictureIsFittedOrPrintedAtItsSize(ByVal printType As Integer, ByVal landscape As Boolean)
        StartScan()
        Dim picture = Path.Combine(Path.GetTempPath(), "print-" & Guid.NewGuid().ToString("N") & ".bmp")
        Using bmp As New Bitmap(3000, 2000)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(picture, Imaging.ImageFormat.Bmp)
        End Using
        SetField("print_type", printType)
        SetField("printpath", picture)
        SetField("isCopytoprint", True)
        Dim settings = scan.PrintDialog1.PrinterSettings.DefaultPageSettings
        settings.Landscape = landscape
        ' Mono leaves the printable area empty; the program then lays out on the whole paper.
        Dim area = If(settings.PrintableArea.Width = 0, New SizeF(settings.PaperSize.Width, settings.PaperSize.Height), settings.PrintableArea.Size)
        Dim page = If(landscape, New Size(CInt(area.Height), CInt(area.Width)), New Size(CInt(area.Width), CInt(area.Height)))
        Dim unit = If(Type.GetType("Mono.Runtime") IsNot Nothing, 0.72, 1.0)
        Using sheet As New Bitmap(CInt(page.Width * unit), CInt(page.Height * unit))
            Using g = Graphics.FromImage(sheet)
                g.Clear(Color.White)
                scan.PrintDocument1_PrintPage(Nothing, New Printing.PrintPageEventArgs(g, Rectangle.Empty, New Rectangle(Point.Empty, page), settings))
            End Using
            Dim expected As Size
            If printType = 2 Then
                ' Turned upright for the portrait page: 2000 x 3000 fitted to the page.
                expected = If(2000 / 3000 < page.Width / page.Height, New Size(page.Height * 2000 / 3000, page.Height), New Size(page.Width, page.Width * 3000 / 2000))
            Else
                Dim dpi As Integer = Field("h_dpi")
                expected = New Size(3000 * 100 / dpi, 2000 * 100 / dpi)
            End If
            Dim drawn = RedArea(sheet)
            Assert.InRange(drawn.Width, Math.Min(expected.Width, page.Width) * unit - 2, Math.Min(expected.Width, page.Width) * unit + 2)
            Assert.InRange(drawn.Height, Math.Min(expected.Height, page.Height) * unit - 2, Math.Min(expected.Height, page.Height) * unit + 2)
            Assert.InRange(drawn.Left + drawn.Width \ 2, sheet.Width \ 2 - 2, sheet.Width \ 2 + 2)
        End Using
        scan.PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = False
    End Sub

    Private Shared Function RedArea(ByVal sheet As Bitmap) As Rectangle
        Dim left = sheet.Width, top = sheet.Height, right = -1, bottom = -1
        For y = 0 To sheet.Height - 1
            For x = 0 To sheet.Width - 1 Step 2
                Dim c = sheet.GetPixel(x, y)
                If c.R > 200 AndAlso c.G < 60 Then
                    left = Math.Min(left, x) : right = Math.Max(right, x)
                    top = Math.Min(top, y) : bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        Return Rectangle.FromLTRB(left, top, right + 2, bottom + 1)
    End Function
End Class

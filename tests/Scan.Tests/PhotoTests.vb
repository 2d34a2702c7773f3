Imports System.Drawing.Imaging

Public Class PhotoTests
    Inherits ScanHost

    ' The photo is saved in each file type at the frame's size and listed by its path
    ' (libgdiplus keeps no resolution in the files it writes, so the DPI is not checked).
    <Fact>
    Public Sub PhotoIsSavedInEachFileType()
        StartScan()
        Dim folder = NewSaveFolder()
        ' The shutter sound has no sound device here; the photos must still be taken.
        scan.CheckBoxSound.Checked = True
        Dim formats() As ImageFormat = {ImageFormat.Bmp, ImageFormat.Jpeg, ImageFormat.Tiff, Nothing, ImageFormat.Png, ImageFormat.Gif}
        For i = 0 To 5
            scan.ComboBox文件类型.SelectedIndex = i
            Dim file = TakePhoto()
            Assert.Equal(folder, Path.GetDirectoryName(file))
            If formats(i) Is Nothing Then
                Assert.StartsWith("%PDF", IO.File.ReadAllText(file))
                Continue For
            End If
            Using img = Image.FromFile(file)
                Assert.Equal(formats(i).Guid, img.RawFormat.Guid)
                Assert.Equal(New Size(2000, 1600), img.Size)
            End Using
        Next
        scan.ComboBox文件类型.SelectedIndex = 0
        ' A photo that cannot be written (BMP, deskewed, JPEG, document) is reported and neither
        ' listed nor counted, and the preview goes on.
        scan.TextBox文件目录.Text = Path.Combine(folder, "missing")
        Dim count = scan.ListView1.Items.Count, suffix = scan.TextBox后缀.Text
        For Each shot In {0, 1, 2, 3}
            scan.CheckBox自动纠偏.Checked = (shot = 1)
            scan.ComboBox文件类型.SelectedIndex = If(shot = 2, 1, 0)
            Dim reported = CloseNextWindow()
            If shot = 3 Then scan.Bt_Document.PerformClick() Else scan.Button主头拍照.PerformClick()
            Assert.True(WaitFor(reported), "no message")
            Assert.Equal(count, scan.ListView1.Items.Count)
            Assert.Equal(suffix, scan.TextBox后缀.Text)
        Next
        Dim frame = Field("bm")
        Assert.True(WaitFor(Function() Field("bm") IsNot frame))
        scan.CheckBox自动纠偏.Checked = False
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.CheckBoxSound.Checked = False
    End Sub

    ' A grey TIFF photo and the TIFF export of an 8-bit picture open and show the
    ' picture (libgdiplus cannot write an 8-bit indexed TIFF).
    <Fact>
    Public Sub EightBitPicturesGiveReadableTiffs()
        StartScan()
        Dim folder = NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.ComboBox颜色格式.SelectedIndex = 1
        Dim greyBmp = TakePhoto()
        scan.ComboBox文件类型.SelectedIndex = 2
        Dim greyTif = TakePhoto()
        Dim export = Path.Combine(folder, "export.tiff")
        Assert.True(scan.SaveMultipage(New List(Of String) From {greyBmp}, export))
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.ComboBox颜色格式.SelectedIndex = 0
        Using original As New Bitmap(greyBmp), photo As New Bitmap(greyTif), exported As New Bitmap(export)
            Assert.Equal(original.Size, photo.Size)
            Assert.Equal(original.Size, exported.Size)
            Dim centre = original.GetPixel(1000, 800).R
            Assert.InRange(CInt(photo.GetPixel(1000, 800).R), centre - 20, centre + 20)
            Assert.Equal(original.GetPixel(1000, 800).ToArgb(), exported.GetPixel(1000, 800).ToArgb())
        End Using
    End Sub

    ' Grey gives an 8-bit grey image, black-and-white only 0 and 255, and background removal
    ' turns the page's background white.
    <Fact>
    Public Sub ColourModesAndBackgroundRemoval()
        StartScan()
        NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        Dim margin = New Point(580, 800)
        Using photo = New Bitmap(TakePhoto())
            Assert.InRange(CInt(photo.GetPixel(margin.X, margin.Y).R), 200, 250)
        End Using
        scan.CheckBoxDelBackCol.Checked = True
        Using photo = New Bitmap(TakePhoto())
            Assert.Equal(Color.FromArgb(255, 255, 255).ToArgb(), photo.GetPixel(margin.X, margin.Y).ToArgb())
            Assert.True(photo.GetPixel(5, 5).R < 200)
        End Using
        scan.CheckBoxDelBackCol.Checked = False
        scan.ComboBox颜色格式.SelectedIndex = 1
        Using photo = Image.FromFile(TakePhoto())
            Assert.Equal(PixelFormat.Format8bppIndexed, photo.PixelFormat)
            Assert.True(photo.Palette.Entries.All(Function(c) c.R = c.G AndAlso c.G = c.B))
        End Using
        scan.ComboBox颜色格式.SelectedIndex = 2
        Using photo = New Bitmap(TakePhoto())
            Dim values As New HashSet(Of Integer)
            For y = 0 To photo.Height - 1 Step 7
                For x = 0 To photo.Width - 1 Step 7
                    values.Add(photo.GetPixel(x, y).R)
                Next
            Next
            Assert.Equal({0, 255}, values.OrderBy(Function(v) v).ToArray())
        End Using
        scan.ComboBox颜色格式.SelectedIndex = 0
    End Sub

    ' Naming by prefix and counter, by time, and by a typed name (the time after Cancel).
    <Fact>
    Public Sub PhotosAreNamedByTheChosenRule()
        StartScan()
        NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.RadioButton1.Checked = True
        scan.TextBox命名.Text = "page"
        scan.TextBox后缀.Text = "0009"
        Assert.Equal("page_0009.bmp", Path.GetFileName(TakePhoto()))
        Assert.Equal("0010", scan.TextBox后缀.Text)
        scan.RadioButton2.Checked = True
        Assert.Matches("^\d{14}\.bmp$", Path.GetFileName(TakePhoto()))
        scan.RadioButton4.Checked = True
        AnswerDialog(Of Global.Scan.InputFileName)("typed")
        Assert.Equal("typed.bmp", Path.GetFileName(TakePhoto()))
        AnswerDialog(Of Global.Scan.InputFileName)(Nothing)
        Assert.Matches("^\d{14}\.bmp$", Path.GetFileName(TakePhoto()))
        scan.RadioButton1.Checked = True
        scan.TextBox命名.Text = "IMG"
    End Sub

    ' A typed name that FindChar flags is refused with a message and asked for again; at each
    ' showing, and back from the message, the focus is in the text box with the name selected.
    <Fact>
    Public Sub TypedNameIsCheckedAndAskedAgain()
        StartScan()
        Dim folder = NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.RadioButton4.Checked = True
        Dim answers As New Queue(Of String)({"first", "x/y", "good"})
        Dim message As String = Nothing
        Dim focused As New List(Of Boolean)
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name.Contains("MessageBox"))
                                    Dim dialog = Global.Scan.My.MyProject.Forms.InputFileName
                                    If box IsNot Nothing Then
                                        message = MessageText(box)
                                        box.Close()
                                    ElseIf dialog.Visible AndAlso answers.Count > 0 Then
                                        focused.Add(dialog.TextBox1.Focused AndAlso dialog.TextBox1.SelectionLength = dialog.TextBox1.Text.Length)
                                        dialog.TextBox1.Text = answers.Dequeue()
                                        ' Pressed after this tick: its message box is closed by a later tick.
                                        dialog.BeginInvoke(New Action(AddressOf dialog.Button确定.PerformClick))
                                    End If
                                End Sub
        answer.Start()
        Assert.Equal("first.bmp", Path.GetFileName(TakePhoto()))
        Assert.Equal("good.bmp", Path.GetFileName(TakePhoto()))
        answer.Stop()
        Assert.Contains("\ / : * ? "" < > | ! &", message)
        Assert.Equal({"first.bmp", "good.bmp"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.Equal(2, scan.ListView1.Items.Count)
        Assert.Equal({True, True, True}, focused.ToArray())
        scan.RadioButton1.Checked = True
    End Sub

    ' Enter and F12 take a photo like the button.
    <Fact>
    Public Sub EnterAndF12TakeAPhoto()
        StartScan()
        NewSaveFolder()
        For Each key In {Keys.Enter, Keys.F12}
            Dim count = scan.ListView1.Items.Count
            Run("Scan_KeyDown", scan, New KeyEventArgs(key))
            Assert.True(WaitFor(Function() scan.ListView1.Items.Count = count + 1))
        Next
    End Sub

    ' CheckNameRule refuses an empty counter, so the photo button takes nothing.
    <Fact>
    Public Sub EmptyCounterIsRefused()
        scan = Global.Scan.My.MyProject.Forms.Scan
        scan.TextBox后缀.Text = ""
        Assert.False(scan.CheckNameRule())
        scan.TextBox后缀.Text = "0001"
        Assert.True(scan.CheckNameRule())
        scan.Dispose()
    End Sub

    ' FindChar finds the characters a file name cannot hold.
    <Fact>
    Public Sub FindCharFindsForbiddenCharacters()
        scan = Global.Scan.My.MyProject.Forms.Scan
        Assert.True(scan.FindChar("a?b"))
        Assert.True(scan.FindChar("a&b"))
        Assert.False(scan.FindChar("ABC-123"))
        scan.Dispose()
    End Sub

    ' GenThumbnail fits the picture into 100 x 75 and centres it.
    <Fact>
    Public Sub ThumbnailIsFittedAndCentred()
        scan = Global.Scan.My.MyProject.Forms.Scan
        Using tall As New Bitmap(300, 400)
            Using g = Graphics.FromImage(tall)
                g.Clear(Color.Red)
            End Using
            Using thumb As Bitmap = Run("GenThumbnail", tall)
                Assert.Equal(New Size(100, 75), thumb.Size)
                Assert.Equal(0, thumb.GetPixel(10, 37).A)
                Assert.Equal(Color.Red.ToArgb(), thumb.GetPixel(50, 37).ToArgb())
            End Using
        End Using
        scan.Dispose()
    End Sub
End Class

Public Class ContinuousTests
    Inherits ScanHost

    Private ReadOnly cameraLog As String = Path.GetTempFileName()

    Public Sub New()
        Environment.SetEnvironmentVariable("CAMAPI_LOG", cameraLog)
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("CAMAPI_LOG", Nothing)
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE", Nothing)
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE2", Nothing)
    End Sub

    Private Function Saved(ByVal folder As String) As Integer
        Return Directory.GetFiles(folder).Length
    End Function

    ' A page lying still gives one photo, a new page that lies still a second one, nothing
    ' while paused, and stop resets the count; closing gives the main window's controls back.
    <Fact>
    Public Sub SmartShootingTakesOnePhotoPerNewPage()
        CameraSees(Sub(g) g.FillRectangle(Brushes.Black, 500, 300, 600, 40))
        StartScan()
        Dim folder = NewSaveFolder()
        scan.Button连拍.PerformClick()
        Dim wise = Global.Scan.My.MyProject.Forms.WiseShoot
        Assert.False(scan.Button主头拍照.Enabled)
        wise.Button开始.PerformClick()
        Assert.True(WaitFor(Function() Saved(folder) = 1, 20000), "no photo of the first page")
        WaitFor(Function() False, 3000)
        Assert.Equal(1, Saved(folder))
        Assert.Equal("1", wise.Label2.Text)
        wise.Button暂停.PerformClick()
        CameraSees(Sub(g)
                       g.Clear(Color.FromArgb(110, 110, 110))
                       g.FillRectangle(Brushes.White, 100, 50, 700, 1100)
                   End Sub)
        WaitFor(Function() False, 4000)
        Assert.Equal(1, Saved(folder))
        wise.Button暂停.PerformClick()
        Assert.True(WaitFor(Function() Saved(folder) = 2, 20000), "no photo of the second page")
        wise.Button停止.PerformClick()
        Assert.Equal("0", wise.Label2.Text)
        wise.Button关闭.PerformClick()
        Assert.True(scan.Button主头拍照.Enabled)
    End Sub

    ' The frame smart shooting keeps leaves the photo buffer its size, so a photo at
    ' the largest resolution follows.
    <Fact>
    Public Sub PhotoAfterSmartShootingFrame()
        StartScan()
        NewSaveFolder()
        SetField("startWiseShoot", True)
        Assert.True(WaitFor(Function() Not CBool(Field("startWiseShoot"))))
        Using photo = Image.FromFile(TakePhoto())
            Assert.Equal(New Size(2000, 1600), photo.Size)
        End Using
        GC.Collect()
        Assert.Equal(New Size(2000, 1600), Image.FromFile(TakePhoto()).Size)
    End Sub

    ' Timed shooting of 3 saves 3 photos and stops its timer; a second run of 2 follows.
    <Fact>
    Public Sub TimedShootingTakesTheCount()
        StartScan()
        Dim folder = NewSaveFolder()
        scan.Button定时连拍.PerformClick()
        Dim timing = Global.Scan.My.MyProject.Forms.TimingShot
        WaitFor(Function() False, 300)
        timing.NumericUpDown间隔.Value = 1
        timing.NumericUpDown张数.Value = 3
        timing.Button开始.PerformClick()
        Assert.True(WaitFor(Function() Not scan.Timer连拍.Enabled, 15000))
        Assert.True(WaitFor(Function() Saved(folder) = 3))
        Assert.Equal("3", timing.Label4.Text)
        timing.NumericUpDown张数.Value = 2
        timing.Button开始.PerformClick()
        Assert.True(WaitFor(Function() Saved(folder) = 5, 15000))
        timing.Close()
        Assert.True(scan.Button主头拍照.Enabled)
    End Sub

    ' The second camera opens at its smallest size of at most 640 x 480, draws in Panel10,
    ' takes its own photo, reopens at another size, shows its settings, is merged into the main
    ' photo where it is shown, and closes.
    <Fact>
    Public Sub SecondCameraShowsShootsMergesAndCloses()
        Dim red = Path.Combine(Path.GetTempPath(), "red.bmp")
        Using bmp As New Bitmap(640, 480)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(red, Imaging.ImageFormat.Bmp)
        End Using
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE2", red)
        StartScan()
        NewSaveFolder()
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.CheckBox打开副摄像头.Checked = True
        Assert.True(scan.Panel10.Visible)
        Assert.True(scan.Controls.GetChildIndex(scan.Panel10) < scan.Controls.GetChildIndex(scan.Panel11), "the preview hides the second picture")
        Assert.Equal("640*480", scan.ComboBox副头分辨率.SelectedItem)
        Assert.True(WaitFor(Function() Field("S_bm") IsNot Nothing))
        Using photo = Image.FromFile(TakePhoto(scan.Button副头拍照))
            Assert.Equal(New Size(640, 480), photo.Size)
        End Using
        scan.ComboBox副头分辨率.SelectedIndex = 1
        Assert.True(WaitFor(Function() File.ReadAllText(cameraLog).Contains("camera 1 opened at width 320")))
        Assert.True(WaitFor(Function() Not scan.Timer3切换.Enabled))
        scan.Button副头设置.PerformClick()
        Assert.Contains("settings of camera 1", File.ReadAllText(cameraLog))
        ' The picture is dragged to the preview's top-left corner, then merged there.
        Drag(scan.Panel10, New Point(10, 10), New Point(-5000, -5000))
        scan.CheckBox与主画合并.Checked = True
        Using photo = New Bitmap(TakePhoto())
            Assert.Equal(Color.Red.ToArgb(), photo.GetPixel(10, 10).ToArgb())
            Assert.NotEqual(Color.Red.ToArgb(), photo.GetPixel(photo.Width - 10, photo.Height - 10).ToArgb())
        End Using
        scan.CheckBox与主画合并.Checked = False
        scan.CheckBox打开副摄像头.Checked = False
        Assert.Contains("camera 1 closed", File.ReadAllText(cameraLog))
        Assert.False(scan.Panel10.Visible)
    End Sub

    ' GetCamFormat, GetCamPixWidths and GetCamPixHeights read the camera's format triples.
    <Fact>
    Public Sub FormatListIsRead()
        scan = Global.Scan.My.MyProject.Forms.Scan
        Assert.Equal(1, CInt(Run("GetCamFormat", 0)))
        Assert.Equal({1600, 1280, 800, 640}, CType(Run("GetCamPixWidths", 0, 1), Integer()))
        Assert.Equal({480, 240}, CType(Run("GetCamPixHeights", 1, 1), Integer()))
        Assert.Empty(CType(Run("GetCamPixWidths", 0, 2), Integer()))
        scan.Dispose()
    End Sub

    ' Dragging the second camera's picture keeps it inside the preview, and its place is kept.
    <Fact>
    Public Sub SecondPictureStaysInsideThePreview()
        StartScan()
        scan.CheckBox打开副摄像头.Checked = True
        For Each target In {New Point(-5000, -5000), New Point(5000, 5000)}
            Drag(scan.Panel10, New Point(10, 10), target)
            Assert.InRange(scan.Panel10.Left, scan.Panel11.Left, scan.Panel11.Right - scan.Panel10.Width)
            Assert.InRange(scan.Panel10.Top, scan.Panel11.Top, scan.Panel11.Bottom - scan.Panel10.Height)
            Assert.Equal(scan.Panel10.Location, New Point(scan.Config.secCamLeft, scan.Config.secCamTop))
        Next
        ' A picture that fits stays where it is when the main camera is reopened.
        Drag(scan.Panel10, New Point(20, 10), New Point(10, 10))
        Dim place = scan.Panel10.Location
        scan.ComboBox主头分辨率.SelectedIndex = If(scan.ComboBox主头分辨率.SelectedIndex = 0, 1, 0)
        Assert.True(WaitFor(Function() Not scan.Timer2切换.Enabled))
        Assert.Equal(place, scan.Panel10.Location)
        scan.CheckBox打开副摄像头.Checked = False
    End Sub
End Class

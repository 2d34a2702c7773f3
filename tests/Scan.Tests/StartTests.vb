Public Class StartTests
    Inherits ScanHost

    Private ReadOnly cameraLog As String = Path.GetTempFileName()

    Public Sub New()
        Environment.SetEnvironmentVariable("CAMAPI_LOG", cameraLog)
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("CAMAPI_LOG", Nothing)
    End Sub

    ' The main camera opens at the largest size, its frames reach the panel, the INI file
    ' gets the defaults and the registry the save folder.
    <Fact>
    Public Sub StartShowsTheMainCameraLive()
        File.Delete(IniFile)
        StartScan()
        Assert.Equal("2000*1600", scan.ComboBox主头分辨率.Items(0))
        Assert.Equal(1600, CInt(Field("ImgWidth")))
        ' The frame is drawn into the panel's back buffer, which BitBlt puts on the screen.
        Assert.True(WaitFor(Function() CType(Field("bm_All"), Bitmap).GetPixel(scan.Panel11.Width \ 2, scan.Panel11.Height \ 2).R < 245))
        Assert.Equal("IMG", IniValue("NameRule"))
        Assert.Equal("80", IniValue("ImgQuality"))
        Assert.Equal(scan.TextBox文件目录.Text, My.Computer.Registry.CurrentUser.OpenSubKey("ljbpathconfig").GetValue("savepath"))
        Assert.True(Directory.Exists(scan.TextBox文件目录.Text))
    End Sub

    ' Without a supported camera Scan says so and closes.
    <Theory>
    <InlineData("CAMAPI_COUNT", "0")>
    <InlineData("CAMAPI_PID", "12345678")>
    Public Sub NoSupportedCameraClosesTheForm(ByVal setting As String, ByVal value As String)
        Environment.SetEnvironmentVariable(setting, value)
        Dim message As String = Nothing
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If box IsNot scan Then
                                            message = MessageText(box)
                                            box.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        scan = Global.Scan.My.MyProject.Forms.Scan
        scan.Show()
        Assert.True(WaitFor(Function() scan.IsDisposed))
        WaitFor(Function() False, 500)
        closer.Stop()
        Assert.Contains("未发现合适的摄像头", message)
    End Sub

    ' Zoom, actual size and fit change the scale and the start offsets as their code says.
    <Fact>
    Public Sub ZoomButtonsChangeTheScale()
        StartScan()
        Dim fit As Integer = Field("放大倍数")
        scan.ToolStripButton放大.PerformClick()
        Assert.Equal(fit + 2, CInt(Field("放大倍数")))
        scan.ToolStripButton缩小.PerformClick()
        Assert.Equal(fit + 1, CInt(Field("放大倍数")))
        scan.ToolStripButton实际像素.PerformClick()
        Assert.Equal(100, CInt(Field("放大倍数")))
        Assert.Equal(CInt((1600 - scan.Panel11.Width) / 2), CInt(Field("图片起始X")))
        scan.ToolStripButton适合大小.PerformClick()
        Assert.Equal(fit, CInt(Field("放大倍数")))
        Assert.Equal(0, CInt(Field("图片起始Y")))
        ' A small wheel step up zooms out like a whole notch.
        Run("Scan_MouseWheel", scan, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 20))
        Assert.Equal(fit + 2, CInt(Field("放大倍数")))
    End Sub

    ' A turn to the right is kept in RotateDir across a restart.
    <Fact>
    Public Sub RotationIsKeptAcrossARestart()
        StartScan()
        Dim before As Integer = Field("RoateCount")
        scan.ToolStripButton右旋.PerformClick()
        Assert.Equal((before + 1) Mod 4, CInt(Field("RoateCount")))
        Assert.True(WaitFor(Function() CType(Field("bm"), Bitmap).Width = 1200))
        CloseScan()
        Assert.Equal(CStr((before + 1) Mod 4), IniValue("RotateDir"))
        StartScan()
        Assert.Equal((before + 1) Mod 4, CInt(Field("RoateCount")))
        scan.ToolStripButton左旋.PerformClick()
    End Sub

    Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Declare Function XGetWindowAttributes Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal attributes() As Integer) As Integer

    Private Shared ReadOnly display As IntPtr = XOpenDisplay(IntPtr.Zero)

    ''' <summary>
    ''' The size of Scan's top-level X window (Mono's own bounds only repeat what was assigned).
    ''' </summary>
    Private Function WindowSize() As Size
        Dim root, parent, children As IntPtr, count As Integer
        XQueryTree(display, scan.Handle, root, parent, children, count)
        Dim attributes(40) As Integer
        XGetWindowAttributes(display, parent, attributes)
        Return New Size(attributes(2), attributes(3))
    End Function

    ' Fullscreen hides the side panels and its window covers the screen; leaving it restores
    ' the window's bounds and size, and the fullscreen toolbar is not left showing.
    <Fact>
    Public Sub FullscreenAndBack()
        StartScan()
        Dim bounds = scan.Bounds
        Dim windowed = WindowSize()
        scan.ToolStripButton全屏.PerformClick()
        Assert.False(scan.TabControl1.Visible)
        Assert.False(scan.Panel6.Visible)
        Assert.Equal(Screen.PrimaryScreen.Bounds.Width, scan.Panel11.Width)
        Assert.True(WaitFor(Function() WindowSize() = Screen.PrimaryScreen.Bounds.Size, 2000), "fullscreen window " & WindowSize().ToString())
        scan.ToolStripButton退出全屏.PerformClick()
        Assert.True(scan.TabControl1.Visible)
        Assert.Equal(bounds, scan.Bounds)
        Assert.Equal(scan.Panel6.Top - 5, scan.Panel11.Height)
        Assert.True(WaitFor(Function() WindowSize() = windowed, 2000), "window " & WindowSize().ToString())
        Assert.False(scan.Panel8.Visible)
    End Sub

    ' Another resolution or another camera reopens the main camera on it.
    <Fact>
    Public Sub ChoosingResolutionOrCameraReopens()
        StartScan()
        scan.ComboBox主头分辨率.SelectedIndex = 2
        Assert.True(WaitFor(Function() CInt(Field("ImgWidth")) = 1280 AndAlso CType(Field("bm"), Bitmap).Width = 1280))
        Assert.Equal("1280*960", scan.Config.ResolutionStr)
        WaitFor(Function() Not scan.Timer2切换.Enabled)
        scan.ComboBox主头分辨率.SelectedIndex = 1
        Assert.True(WaitFor(Function() CInt(Field("ImgWidth")) = 1600 AndAlso Not scan.Timer2切换.Enabled))
        scan.ComboBox主摄像头.SelectedIndex = 1
        Assert.True(WaitFor(Function() CInt(Field("ImgWidth")) = 640 AndAlso CType(Field("bm"), Bitmap).Width = 640))
        Assert.Equal(1, scan.myMainCam.id)
        Assert.Contains("camera 1 opened at width 640", File.ReadAllText(cameraLog))
        WaitFor(Function() Not scan.Timer2切换.Enabled)
        scan.ComboBox主摄像头.SelectedIndex = 0
        Assert.True(WaitFor(Function() CInt(Field("ImgWidth")) = 1600 AndAlso Not scan.Timer2切换.Enabled))
    End Sub

    ' Brightness and exposure reach the camera and its frames; the default button resets.
    <Fact>
    Public Sub BrightnessAndExposureReachTheCamera()
        StartScan()
        Dim min, max, stepping, def, flags, cur As Integer
        scan.TrackBar亮度.Value = 0
        Run("TrackBar亮度_Scroll", scan.TrackBar亮度, EventArgs.Empty)
        Threading.Thread.Sleep(300)
        Dim dark = DeskPixel()
        scan.TrackBar亮度.Value = 40
        Run("TrackBar亮度_Scroll", scan.TrackBar亮度, EventArgs.Empty)
        Global.Scan.Scan.CAM_ProGetA(0, min, max, stepping, def, flags, cur)
        Assert.Equal(40, cur)
        Threading.Thread.Sleep(300)
        Assert.Equal(dark + 40, DeskPixel())
        scan.CheckBox自动曝光.Checked = True
        scan.CheckBox自动曝光.Checked = False
        Global.Scan.Scan.CAM_CtlGetA(4, min, max, stepping, def, flags, cur)
        Assert.Equal(def, cur)
        scan.Button默认.PerformClick()
        Global.Scan.Scan.CAM_ProGetA(0, min, max, stepping, def, flags, cur)
        Assert.Equal(def, cur)
        Assert.Equal(def, scan.TrackBar亮度.Value)
    End Sub

    ' The grey desk in the corner of the latest frame.
    Private Function DeskPixel() As Integer
        WaitFor(Function() False, 300)
        Return CType(Field("bm"), Bitmap).GetPixel(5, 5).R
    End Function

    ' Settings changed in one run are there in the next, and so are the brightness and
    ' manual exposure, and without a saved exposure the manual one starts at its minimum + 2.
    <Fact>
    Public Sub SettingsSurviveARestart()
        StartScan()
        scan.ComboBox文件类型.SelectedIndex = 1
        scan.RadioButton2.Checked = True
        scan.TrackBar图像质量.Value = 55
        Run("TrackBar图像质量_Scroll", scan.TrackBar图像质量, EventArgs.Empty)
        scan.TrackBar亮度.Value = 30
        Run("TrackBar亮度_Scroll", scan.TrackBar亮度, EventArgs.Empty)
        scan.CheckBox自动曝光.Checked = False
        CloseScan()
        File.WriteAllLines(IniFile, File.ReadAllLines(IniFile).Select(Function(l) If(l.StartsWith("exposure="), "exposure=100", l)))
        StartScan()
        Assert.Equal(1, scan.ComboBox文件类型.SelectedIndex)
        Assert.True(scan.RadioButton2.Checked)
        Assert.Equal(55, scan.TrackBar图像质量.Value)
        Assert.Equal(30, scan.TrackBar亮度.Value)
        Assert.False(scan.CheckBox自动曝光.Checked)
        Assert.Equal(scan.TrackBar曝光.Minimum + 2, scan.TrackBar曝光.Value)
        ' The default button's brightness is the one the next start brings back.
        scan.Button默认.PerformClick()
        CloseScan()
        StartScan()
        Assert.Equal(0, scan.TrackBar亮度.Value)
        Assert.True(scan.CheckBox自动曝光.Checked)
        scan.ComboBox文件类型.SelectedIndex = 0
        scan.RadioButton1.Checked = True
    End Sub

    ' The focus button sends one focus request to the camera.
    <Fact>
    Public Sub FocusButtonAsksTheCameraOnce()
        StartScan()
        Dim before = File.ReadAllLines(cameraLog).Count(Function(l) l.Contains("focus request"))
        scan.ToolStripButtonFocus.PerformClick()
        Assert.Equal(before + 1, File.ReadAllLines(cameraLog).Count(Function(l) l.Contains("focus request")))
        ' The paper check's copying loop runs beside the window, which keeps showing frames.
        Run("纸张检测")
        Dim frame = Field("bm")
        Assert.True(WaitFor(Function() Field("bm") IsNot frame))
    End Sub

    ' Closing releases the cameras in the timer's steps and writes the settings.
    <Fact>
    Public Sub ClosingReleasesTheCameraAndSaves()
        StartScan()
        File.Delete(IniFile)
        scan.Close()
        Assert.False(scan.IsDisposed)
        Assert.DoesNotContain("closed", File.ReadAllText(cameraLog))
        Assert.True(WaitFor(Function() scan.IsDisposed))
        Assert.Contains("camera 0 closed", File.ReadAllText(cameraLog))
        Assert.Equal("IMG", IniValue("NameRule"))
    End Sub
End Class

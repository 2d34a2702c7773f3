''' <summary>
''' A dialog that runs a continuous capture mode on the main Scan form. Start sets
''' Scan.startWiseShoot and enables Scan's Timer智能连拍, and Stop clears both. Pause toggles the public
''' isStop flag, and Stop always forces that flag back off. The two tuning sliders copy their values
''' into Scan.xcValue and Scan.RangeValue. The exposure slider sends its value to the camera through
''' CAM_CtlSetA and mirrors it into Scan's config and controls. Closing the dialog clears
''' Scan.isWiseShoot and re-enables Scan's controls.
''' </summary>
Public Class WiseShoot

    ''' <summary>
    ''' Public so other code can update it; it is reset to 0 on load and on Stop, and Stop shows the
    ''' reset value in Label2.
    ''' </summary>
    Public count As Integer = 0
    ''' <summary>
    ''' True while paused; Pause flips it and Stop clears it so the next Start does not begin
    ''' paused.
    ''' </summary>
    Public isStop As Boolean = False

    Private Sub WiseShoot_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whether from the Close button or the window frame, so the main form
        ' is always handed back.
        Scan.isWiseShoot = False
        control_enable()
    End Sub

    '' <summary>
    '' 窗体加载
    '' </summary>
    '' <param name="sender"></param>
    '' <param name="e"></param>
    '' <remarks></remarks>
    Private Sub WiseShoot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '显示在屏幕中央
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        ' The "/" gives a Double that is rounded when assigned, e.g. a work-area height of 1040
        ' and a form height of 300 give Top = 370.
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        count = 0

        ' When the main camera is not open, the exposure slider keeps its designer range and
        ' value.
        If Scan.isOpenMainCam = True Then
            '自动曝光
            If Scan.Config.是否自动曝光 = True Then
                ' Minimum and Maximum are set before Value, because a Value outside the range
                ' would throw.
                Me.TrackBar1.Minimum = Scan.曝光最小值
                Me.TrackBar1.Maximum = Scan.曝光最大值
                Me.TrackBar1.Value = Scan.Config.曝光值
                Me.Label9.Text = Scan.Config.曝光值
                ' Setting Checked raises CheckedChanged, which writes the same setting back to
                ' Scan, so this is harmless.
                Me.CheckBox1.Checked = True
            Else
                '手动曝光
                Scan.CAM_CtlSetA(4, Scan.Config.曝光值, 0)
                Me.TrackBar1.Minimum = Scan.曝光最小值
                Me.TrackBar1.Maximum = Scan.曝光最大值
                Me.TrackBar1.Value = Scan.Config.曝光值
                Me.Label9.Text = Scan.Config.曝光值
                Me.CheckBox1.Checked = False
            End If
        End If
    End Sub
    
    Private Sub Button开始_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button开始.Click
        ' The flag is set before the timer is enabled, so the first tick already sees it true.
        Scan.startWiseShoot = True
        Scan.Timer智能连拍.Enabled = True
        Me.Button开始.Enabled = False
        Me.Button关闭.Enabled = False
        Me.Button暂停.Enabled = True
        Me.Button停止.Enabled = True
        Me.Label3.Visible = True
    End Sub

    Private Sub Button暂停_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button暂停.Click
        If isStop = False Then
            isStop = True
            Me.Button暂停.Text = "继续"
        Else
            isStop = False
            Me.Button暂停.Text = "暂停"
        End If
    End Sub

    Private Sub Button停止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button停止.Click
        ' This un-pauses first, so the button caption and the flag agree for the next run.
        If isStop = True Then
            isStop = False
            Me.Button暂停.Text = "暂停"
        End If

        Scan.startWiseShoot = False
        Scan.Timer智能连拍.Enabled = False
        Me.Button开始.Enabled = True
        Me.Button关闭.Enabled = True
        Me.Button暂停.Enabled = False
        Me.Button停止.Enabled = False
        Me.Label3.Visible = False
        count = 0
        Me.Label2.Text = count
    End Sub

    Private Sub Button关闭_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button关闭.Click
        Me.Close()
    End Sub


    '' <summary>
    '' 主界面控件使能
    '' </summary>
    '' <remarks></remarks>
    Sub control_enable()
        Scan.ComboBox主摄像头.Enabled = True
        Scan.ComboBox主头分辨率.Enabled = True
        Scan.ComboBox文件类型.Enabled = True
        Scan.ComboBox颜色格式.Enabled = True
        Scan.TrackBar亮度.Enabled = True
        Scan.TrackBar曝光.Enabled = True
        Scan.CheckBox自动曝光.Enabled = True
        Scan.Button主图像设置.Enabled = True
        Scan.CheckBox图像合并.Enabled = True
        Scan.CheckBox垂直.Enabled = True
        Scan.CheckBox水平.Enabled = True
        Scan.CheckBox打水印.Enabled = True
        Scan.Button配水印.Enabled = True
        Scan.Button定时连拍.Enabled = True
        Scan.Button主头拍照.Enabled = True
        Scan.Button连拍.Enabled = True
        Scan.Button浏览.Enabled = True
        Scan.Button默认.Enabled = True
    End Sub

    '' <summary>
    '' 相差度
    '' </summary>
    '' <param name="sender"></param>
    '' <param name="e"></param>
    '' <remarks></remarks>
    Private Sub TrackBar相差度_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar相差度.Scroll
        ' Copied into Scan on every scroll; the label shows the same number.
        Scan.xcValue = Me.TrackBar相差度.Value
        Me.Label6.Text = Me.TrackBar相差度.Value
    End Sub

    '' <summary>
    '' 灵敏度
    '' </summary>
    '' <param name="sender"></param>
    '' <param name="e"></param>
    '' <remarks></remarks>
    Private Sub TrackBar灵敏度_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar灵敏度.Scroll
        Scan.RangeValue = Me.TrackBar灵敏度.Value
        Me.Label7.Text = Me.TrackBar灵敏度.Value
    End Sub

    '' <summary>
    '' 亮度调节
    '' </summary>
    '' <param name="sender"></param>
    '' <param name="e"></param>
    '' <remarks></remarks>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        '先检查是否打开主摄像头
        If Scan.isOpenMainCam = True Then
            ' The camera is only touched when it is open; otherwise the slider move has no effect
            ' anywhere.
            Scan.CAM_CtlSetA(4, Me.TrackBar1.Value, 0)
            Me.Label9.Text = Me.TrackBar1.Value
            Scan.Config.曝光值 = Me.TrackBar1.Value
            ' Keeps Scan's exposure slider, label and saved config in step with this dialog.
            Scan.TrackBar曝光.Value = Me.TrackBar1.Value
            Scan.Label曝光.Text = Me.TrackBar1.Value
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        ' Mirrors the choice into both the saved config and Scan's own auto-exposure checkbox.
        If Me.CheckBox1.Checked = True Then
            Scan.Config.是否自动曝光 = True
            Scan.CheckBox自动曝光.Checked = True
        Else
            Scan.Config.是否自动曝光 = False
            Scan.CheckBox自动曝光.Checked = False
        End If
    End Sub

End Class

''' <summary>
''' Runs a timed series of shots by driving Scan.Timer连拍, which lives on the Scan form. The start
''' button records the shot count, zeroes Scan.shotCount and the on-screen counter, and starts the
''' timer. Stopping or closing the form disables the timer, and closing also calls
''' WiseShoot.control_enable.
''' </summary>
Public Class TimingShot

    ''' <summary>
    ''' How many photos the timed run takes.
    ''' </summary>
    Public AllCount As Integer

    Private Sub Button开始_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button开始.Click
        AllCount = NumericUpDown张数.Value
        Scan.shotCount = 0
        Label4.Text = "0"
        ' The interval is in milliseconds, so 2 seconds becomes 2000.
        Scan.Timer连拍.Interval = NumericUpDown间隔.Value * 1000
        Scan.Timer连拍.Enabled = True
        Button开始.Enabled = False
        Button停止.Enabled = True
    End Sub

    Private Sub Button停止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button停止.Click
        Scan.Timer连拍.Enabled = False
        Button开始.Enabled = True
        Button停止.Enabled = False
    End Sub

    Private Sub TimingShot_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Scan.Timer连拍.Enabled = False
        WiseShoot.control_enable()
    End Sub
End Class

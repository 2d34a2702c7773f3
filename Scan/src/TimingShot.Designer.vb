<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimingShot
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDown间隔 = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown张数 = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button开始 = New System.Windows.Forms.Button()
        Me.Button停止 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Text = "间隔(秒):"
        '
        'NumericUpDown间隔
        '
        Me.NumericUpDown间隔.Name = "NumericUpDown间隔"
        Me.NumericUpDown间隔.TabIndex = 1
        Me.NumericUpDown间隔.Location = New System.Drawing.Point(100, 16)
        Me.NumericUpDown间隔.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDown间隔.Minimum = 1
        Me.NumericUpDown间隔.Maximum = 3600
        Me.NumericUpDown间隔.Value = 5
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 50)
        Me.Label2.Text = "拍摄张数:"
        '
        'NumericUpDown张数
        '
        Me.NumericUpDown张数.Name = "NumericUpDown张数"
        Me.NumericUpDown张数.TabIndex = 3
        Me.NumericUpDown张数.Location = New System.Drawing.Point(100, 46)
        Me.NumericUpDown张数.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDown张数.Minimum = 1
        Me.NumericUpDown张数.Maximum = 9999
        Me.NumericUpDown张数.Value = 10
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 80)
        Me.Label3.Text = "已拍张数:"
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 5
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(100, 80)
        Me.Label4.Text = "0"
        Me.Label4.Visible = False
        '
        'Button开始
        '
        Me.Button开始.Name = "Button开始"
        Me.Button开始.TabIndex = 6
        Me.Button开始.Location = New System.Drawing.Point(40, 110)
        Me.Button开始.Size = New System.Drawing.Size(75, 23)
        Me.Button开始.Text = "开始"
        '
        'Button停止
        '
        Me.Button停止.Name = "Button停止"
        Me.Button停止.TabIndex = 7
        Me.Button停止.Location = New System.Drawing.Point(140, 110)
        Me.Button停止.Size = New System.Drawing.Size(75, 23)
        Me.Button停止.Text = "停止"
        Me.Button停止.Enabled = False
        '
        'TimingShot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(260, 150)
        Me.Controls.Add(Me.Button停止)
        Me.Controls.Add(Me.Button开始)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDown张数)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumericUpDown间隔)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.Name = "TimingShot"
        Me.Text = "定时连拍"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown间隔 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown张数 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button开始 As System.Windows.Forms.Button
    Friend WithEvents Button停止 As System.Windows.Forms.Button
End Class

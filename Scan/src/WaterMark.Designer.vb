<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaterMark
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
        Me.TextBox内容 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox字体 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox颜色 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDown透明度 = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown字号 = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDownX = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumericUpDownY = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox时间 = New System.Windows.Forms.CheckBox()
        Me.Button确定 = New System.Windows.Forms.Button()
        Me.Button取消 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 18)
        Me.Label1.Text = "水印内容:"
        '
        'TextBox内容
        '
        Me.TextBox内容.Name = "TextBox内容"
        Me.TextBox内容.TabIndex = 1
        Me.TextBox内容.Location = New System.Drawing.Point(90, 14)
        Me.TextBox内容.Size = New System.Drawing.Size(190, 21)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Text = "字体:"
        '
        'ComboBox字体
        '
        Me.ComboBox字体.Items.AddRange(New Object() {"宋体", "黑体", "幼圆", "楷体", "新宋体"})
        Me.ComboBox字体.Name = "ComboBox字体"
        Me.ComboBox字体.TabIndex = 3
        Me.ComboBox字体.Location = New System.Drawing.Point(90, 44)
        Me.ComboBox字体.Size = New System.Drawing.Size(190, 20)
        Me.ComboBox字体.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 78)
        Me.Label3.Text = "颜色:"
        '
        'ComboBox颜色
        '
        Me.ComboBox颜色.Items.AddRange(New Object() {"白", "黑", "红", "蓝", "绿", "黄"})
        Me.ComboBox颜色.Name = "ComboBox颜色"
        Me.ComboBox颜色.TabIndex = 5
        Me.ComboBox颜色.Location = New System.Drawing.Point(90, 74)
        Me.ComboBox颜色.Size = New System.Drawing.Size(190, 20)
        Me.ComboBox颜色.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 108)
        Me.Label4.Text = "透明度:"
        '
        'NumericUpDown透明度
        '
        Me.NumericUpDown透明度.Name = "NumericUpDown透明度"
        Me.NumericUpDown透明度.TabIndex = 7
        Me.NumericUpDown透明度.Location = New System.Drawing.Point(90, 104)
        Me.NumericUpDown透明度.Size = New System.Drawing.Size(190, 21)
        Me.NumericUpDown透明度.Maximum = 255
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 138)
        Me.Label5.Text = "字号:"
        '
        'NumericUpDown字号
        '
        Me.NumericUpDown字号.Name = "NumericUpDown字号"
        Me.NumericUpDown字号.TabIndex = 9
        Me.NumericUpDown字号.Location = New System.Drawing.Point(90, 134)
        Me.NumericUpDown字号.Size = New System.Drawing.Size(190, 21)
        Me.NumericUpDown字号.Minimum = 1
        Me.NumericUpDown字号.Maximum = 500
        Me.NumericUpDown字号.Value = 50
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 10
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 168)
        Me.Label6.Text = "水平偏移(%):"
        '
        'NumericUpDownX
        '
        Me.NumericUpDownX.Name = "NumericUpDownX"
        Me.NumericUpDownX.TabIndex = 11
        Me.NumericUpDownX.Location = New System.Drawing.Point(110, 164)
        Me.NumericUpDownX.Size = New System.Drawing.Size(170, 21)
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 12
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 198)
        Me.Label7.Text = "垂直偏移(%):"
        '
        'NumericUpDownY
        '
        Me.NumericUpDownY.Name = "NumericUpDownY"
        Me.NumericUpDownY.TabIndex = 13
        Me.NumericUpDownY.Location = New System.Drawing.Point(110, 194)
        Me.NumericUpDownY.Size = New System.Drawing.Size(170, 21)
        '
        'CheckBox时间
        '
        Me.CheckBox时间.Name = "CheckBox时间"
        Me.CheckBox时间.TabIndex = 14
        Me.CheckBox时间.AutoSize = True
        Me.CheckBox时间.Location = New System.Drawing.Point(16, 228)
        Me.CheckBox时间.Text = "添加时间"
        '
        'Button确定
        '
        Me.Button确定.Name = "Button确定"
        Me.Button确定.TabIndex = 15
        Me.Button确定.Location = New System.Drawing.Point(120, 260)
        Me.Button确定.Size = New System.Drawing.Size(75, 23)
        Me.Button确定.Text = "确定"
        '
        'Button取消
        '
        Me.Button取消.Name = "Button取消"
        Me.Button取消.TabIndex = 16
        Me.Button取消.Location = New System.Drawing.Point(205, 260)
        Me.Button取消.Size = New System.Drawing.Size(75, 23)
        Me.Button取消.Text = "取消"
        '
        'WaterMark
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 300)
        Me.Controls.Add(Me.Button取消)
        Me.Controls.Add(Me.Button确定)
        Me.Controls.Add(Me.CheckBox时间)
        Me.Controls.Add(Me.NumericUpDownY)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.NumericUpDownX)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.NumericUpDown字号)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NumericUpDown透明度)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox颜色)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox字体)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox内容)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.AcceptButton = Me.Button确定
        Me.CancelButton = Me.Button取消
        Me.Name = "WaterMark"
        Me.Text = "水印设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox内容 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox字体 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox颜色 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown透明度 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown字号 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownY As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox时间 As System.Windows.Forms.CheckBox
    Friend WithEvents Button确定 As System.Windows.Forms.Button
    Friend WithEvents Button取消 As System.Windows.Forms.Button
End Class

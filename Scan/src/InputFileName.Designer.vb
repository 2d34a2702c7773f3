<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputFileName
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button确定 = New System.Windows.Forms.Button()
        Me.Button取消 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Text = "文件名:"
        '
        'TextBox1
        '
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Location = New System.Drawing.Point(70, 14)
        Me.TextBox1.Size = New System.Drawing.Size(210, 21)
        '
        'Button确定
        '
        Me.Button确定.Name = "Button确定"
        Me.Button确定.TabIndex = 2
        Me.Button确定.Location = New System.Drawing.Point(120, 60)
        Me.Button确定.Size = New System.Drawing.Size(75, 23)
        Me.Button确定.Text = "确定"
        Me.Button确定.DialogResult = System.Windows.Forms.DialogResult.OK
        '
        'Button取消
        '
        Me.Button取消.Name = "Button取消"
        Me.Button取消.TabIndex = 3
        Me.Button取消.Location = New System.Drawing.Point(205, 60)
        Me.Button取消.Size = New System.Drawing.Size(75, 23)
        Me.Button取消.Text = "取消"
        Me.Button取消.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'InputFileName
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 100)
        Me.Controls.Add(Me.Button取消)
        Me.Controls.Add(Me.Button确定)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.AcceptButton = Me.Button确定
        Me.CancelButton = Me.Button取消
        Me.Name = "InputFileName"
        Me.Text = "输入文件名"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button确定 As System.Windows.Forms.Button
    Friend WithEvents Button取消 As System.Windows.Forms.Button
End Class

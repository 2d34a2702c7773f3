''' <summary>
''' Edits the watermark settings kept in Scan.mWaterMark. Loading copies each setting into its
''' control, and OK writes every control back and closes. Cancel closes without writing, so the
''' stored settings change only on OK.
''' </summary>
Public Class WaterMark

    Private Sub WaterMark_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox内容.Text = Scan.mWaterMark.水印内容
        ' Each stored value is clamped into a fixed range before it reaches its control: font
        ' index 0–4, colour 0–5, alpa 0–255, size 1–500 and offsets 0–100. For example, alpa 300
        ' shows as 255 and an index of -1 shows as 0.
        ComboBox字体.SelectedIndex = Math.Max(0, Math.Min(4, Scan.mWaterMark.字体Index))
        ComboBox颜色.SelectedIndex = Math.Max(0, Math.Min(5, Scan.mWaterMark.colorIndex))
        NumericUpDown透明度.Value = Math.Max(0, Math.Min(255, Scan.mWaterMark.alpa))
        NumericUpDown字号.Value = Math.Max(1, Math.Min(500, Scan.mWaterMark.fontsize))
        NumericUpDownX.Value = Math.Max(0, Math.Min(100, Scan.mWaterMark.offsetX))
        NumericUpDownY.Value = Math.Max(0, Math.Min(100, Scan.mWaterMark.offsetY))
        CheckBox时间.Checked = Scan.mWaterMark.isAddTime
    End Sub

    Private Sub Button确定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button确定.Click
        Scan.mWaterMark.水印内容 = TextBox内容.Text
        Scan.mWaterMark.字体Index = ComboBox字体.SelectedIndex
        Scan.mWaterMark.colorIndex = ComboBox颜色.SelectedIndex
        Scan.mWaterMark.alpa = NumericUpDown透明度.Value
        Scan.mWaterMark.fontsize = NumericUpDown字号.Value
        Scan.mWaterMark.offsetX = NumericUpDownX.Value
        Scan.mWaterMark.offsetY = NumericUpDownY.Value
        Scan.mWaterMark.isAddTime = CheckBox时间.Checked
        Me.Close()
    End Sub

    Private Sub Button取消_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button取消.Click
        Me.Close()
    End Sub
End Class

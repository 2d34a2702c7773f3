''' <summary>
''' Closing this form unticks Scan.CheckBox图像合并, so image joining stops with its window.
''' </summary>
Public Class ImagesJoin

    Private Sub ImagesJoin_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Scan.CheckBox图像合并.Checked = False
    End Sub
End Class

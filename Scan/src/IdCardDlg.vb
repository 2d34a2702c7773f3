''' <summary>
''' Keeps the CheckBox1 tick in step with Scan.isPrintIdCardImage both ways: loading the dialog
''' copies the flag into the box, and each later change of the box writes it back.
''' </summary>
Public Class IdCardDlg

    Private Sub IdCardDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Scan.isPrintIdCardImage = True Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            Scan.isPrintIdCardImage = True
        Else
            Scan.isPrintIdCardImage = False
        End If
    End Sub
End Class

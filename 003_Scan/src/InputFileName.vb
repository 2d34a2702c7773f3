Public Class InputFileName

    ''' <summary>
    ''' The typed name; empty after Cancel.
    ''' </summary>
    Public FileNameStr As String = ""

    Private Sub InputFileName_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then
            FileNameStr = TextBox1.Text.Trim()
        Else
            FileNameStr = ""
        End If
    End Sub
End Class

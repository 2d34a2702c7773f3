Public Class InputPassword

    ''' <summary>
    ''' The user password the PDF is encrypted with.
    ''' </summary>
    Public PasswordStr As String = ""

    Private Sub InputPassword_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        PasswordStr = TextBox1.Text
    End Sub
End Class

Public Class InputFileName

    ''' <summary>
    ''' The typed name; empty after Cancel.
    ''' </summary>
    Public FileNameStr As String = ""

    ' Mono does not give a dialog shown again its focus back, so each showing (and the return from
    ' the message below) puts it in the text box with the name selected: typing replaces it.
    Private Sub InputFileName_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TextBox1.Focus()
        TextBox1.SelectAll()
    End Sub

    Private Sub InputFileName_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then
            ' A name that a file cannot hold keeps the dialog open for another one.
            If Scan.FindChar(TextBox1.Text) Then
                MsgBox("文件名不能包含下列字符：\ / : * ? "" < > | ! &")
                e.Cancel = True
                InputFileName_Shown(sender, e)
                Return
            End If
            FileNameStr = TextBox1.Text.Trim()
        Else
            FileNameStr = ""
        End If
    End Sub
End Class

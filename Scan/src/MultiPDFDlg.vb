Public Class MultiPDFDlg

    ''' <summary>
    ''' Finishes the multi-page PDF: the file is closed, encrypted when that option is on, and the
    ''' next PDF page starts a new file.
    ''' </summary>
    Private Sub Button完成_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button完成.Click
        If Scan.thePdfCount > 0 Then
            Scan.pdf_end()
            Scan.PdfEncrypt(Scan.multiPDFpath)
            Scan.UpdateSuffix()
        End If
        Scan.multiPDFCombine = False
        Scan.thePdfCount = 0
        PictureBox1.BackgroundImage = Nothing
        Me.Hide()
    End Sub
End Class

' Stand-in for PDFBox for .NET (not served): the few members Scan's PdfEncrypt calls, handing the
' work on to PDFsharp.
Imports PdfSharp.Pdf.IO

Namespace org.pdfbox.pdmodel.encryption
    ''' <summary>
    ''' The standard security handler's permissions.
    ''' </summary>
    Public Class PDStandardEncryption
        Friend CanPrint As Boolean = True

        Public Sub setCanPrint(ByVal value As Boolean)
            CanPrint = value
        End Sub
    End Class
End Namespace

Namespace org.pdfbox.pdmodel
    ''' <summary>
    ''' A PDF file opened for changes.
    ''' </summary>
    Public Class PDDocument
        Private ReadOnly document As PdfSharp.Pdf.PdfDocument

        Private Sub New(ByVal document As PdfSharp.Pdf.PdfDocument)
            Me.document = document
        End Sub

        Public Shared Function load(ByVal path As String) As PDDocument
            Return New PDDocument(PdfReader.Open(path, PdfDocumentOpenMode.Modify))
        End Function

        Public Sub setEncryptionDictionary(ByVal encryption As encryption.PDStandardEncryption)
            document.SecuritySettings.PermitPrint = encryption.CanPrint
            document.SecuritySettings.PermitFullQualityPrint = encryption.CanPrint
        End Sub

        Public Sub encrypt(ByVal ownerPassword As String, ByVal userPassword As String)
            document.SecuritySettings.OwnerPassword = ownerPassword
            document.SecuritySettings.UserPassword = userPassword
        End Sub

        Public Sub save(ByVal path As String)
            document.Save(path)
        End Sub

        Public Sub close()
            document.Dispose()
        End Sub
    End Class
End Namespace

''' <summary>
''' The class qr, declaring no members or handlers of its own.
''' </summary>
Public Class qr
End Class

Imports ZenvitorPDFUtils.Processors

Namespace PDFConverter
''' <summary>
''' The answer of the password dialog: FileInfo is the file read again with the Password.
''' </summary>
Public Class PasswordConfirmInfo
    Public Property Password As String = String.Empty
    Public Property Cancelled As Boolean = False
    Public Property FileInfo As FileInfo = Nothing
End Class
End Namespace

' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' A file's kind, and a PDF's page count and password, read for real with qpdf; results and progress.

Imports System.IO

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' A file to process and the password that opens it (empty for none).
''' </summary>
Public Class InputFileInfo
    Public Property FileName As String = String.Empty
    Public Property Password As String = String.Empty
End Class

''' <summary>
''' An input file of a task with the result of its check.
''' </summary>
Public Class FileMetaInfo
    Inherits InputFileInfo
    Public Property State As EnumState = EnumState.Failure
    Public Property Exception As Exception = Nothing
End Class

Public Class ProcessResult
    Public Property State As EnumState = EnumState.Failure
    Public Property Exception As Exception = Nothing
End Class

Public Class ProgressEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' 0 to 100.
    ''' </summary>
    Public Property Progress As Integer
End Class

''' <summary>
''' What is known about a file: its kind, whether the password given opens it, and why it can't be read.
''' </summary>
Public Class FileInfo
    ''' <summary>
    ''' The file with the password it was read with.
    ''' </summary>
    Public Property InputFile As InputFileInfo
    Public Property FileType As EnumFileType = EnumFileType.Unknown
    ''' <summary>
    ''' True while the password given does not open the PDF.
    ''' </summary>
    Public Property PasswordProtectd As Boolean = False
    Public Property Exception As Exception = Nothing
    Private m_pages As Integer = 0

    ''' <summary>
    ''' Reads the file with the password: a PDF is opened (its page count read), any other supported file is
    ''' opened for reading. Never throws; a failure is left in Exception.
    ''' </summary>
    Public Shared Function GetInfo(file As String, password As String) As FileInfo
        Dim info As New FileInfo With {
            .InputFile = New InputFileInfo With {.FileName = file, .Password = password},
            .FileType = GetFileType(file)
        }
        Try
            Select Case info.FileType
                Case EnumFileType.Unknown
                    Throw New NotSupportedException("The file type is not supported: " & file)
                Case EnumFileType.PDF
                    info.m_pages = BaseProcessor.PageCount(file, password)
                Case Else
                    IO.File.OpenRead(file).Dispose()
            End Select
        Catch ex As Exception
            info.Exception = ex
            info.PasswordProtectd = TypeOf ex Is PasswordException
        End Try
        Return info
    End Function

    Public Shared Function GetFileType(file As String) As EnumFileType
        Select Case Path.GetExtension(file).ToLowerInvariant()
            Case ".pdf"
                Return EnumFileType.PDF
            Case ".doc", ".docx", ".rtf", ".odt"
                Return EnumFileType.Word
            Case ".ppt", ".pptx", ".odp"
                Return EnumFileType.PPT
            Case ".xls", ".xlsx", ".ods"
                Return EnumFileType.Excel
            Case ".jpg", ".jpeg", ".png", ".bmp", ".gif", ".tif", ".tiff"
                Return EnumFileType.Image
        End Select
        Return EnumFileType.Unknown
    End Function

    ''' <summary>
    ''' Success for a readable file of a supported kind (a PDF opened by the password); otherwise Failure
    ''' with the reason in exception.
    ''' </summary>
    Public Shared Function CheckFileState(file As String, password As String, ByRef exception As Exception) As EnumState
        exception = GetInfo(file, password).Exception
        Return If(exception Is Nothing, EnumState.Success, EnumState.Failure)
    End Function

    Public Function ToDictionary() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"file_name", InputFile.FileName},
            {"file_type", FileType},
            {"file_type_desc", FileType.ToString()},
            {"password_protected", PasswordProtectd},
            {"page_count", m_pages},
            {"error", If(Exception Is Nothing, Nothing, Exception.Message)}
        }
    End Function
End Class

''' <summary>
''' The password given does not open the PDF.
''' </summary>
Friend Class PasswordException
    Inherits Exception
    Public Sub New(file As String)
        MyBase.New("The password does not open " & file)
    End Sub
End Class

End Namespace

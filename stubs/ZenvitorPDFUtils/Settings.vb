' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' The library's states, file kinds and its one setting, AppActivated.

Namespace ZenvitorPDFUtils

''' <summary>
''' The state of a file check, a conversion or a download. Failure is 0, so a fresh ProcessResult or
''' FileMetaInfo reads as failed until something sets Success.
''' </summary>
Public Enum EnumState
    Failure = 0
    Success
    ConvertProgress
    CheckingFiles
    Cancelled
    Doing
    Running
    Completed
End Enum

''' <summary>
''' A file's kind, read from its extension; 0 is a kind no processor takes.
''' </summary>
Public Enum EnumFileType
    Unknown = 0
    PDF
    Word
    PPT
    Excel
    Image
End Enum

''' <summary>
''' Accepted for the PDF-to-Office, HTML and text conversions; the local tools have one mode.
''' </summary>
Public Enum enumConvertPriority
    quality
    speed
End Enum

Public Class Settings
    Public Shared Property AppLanguageCode As String = String.Empty
    Public Shared Property AppPurchaseUrl As String = String.Empty
    Public Shared Property AppCouponPurchaseUrl As String = String.Empty
    ''' <summary>
    ''' While False, every processor handles only the first 5 pages (BaseProcessor.SelectPages).
    ''' </summary>
    Public Shared Property AppActivated As Boolean = False
End Class

End Namespace

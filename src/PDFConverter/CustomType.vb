' Lists the states a conversion job can be in and its three operation kinds.
Namespace PDFConverter
Public Enum enumConvertedStatus
    None
    Wait
    Converting
    Success
    Failed
End Enum

Public Enum enumConvertType
    FromPdf
    ToPDF
    MergePDF
End Enum
End Namespace

Namespace PDFConverter
''' <summary>
''' The converter's settings, kept in the app's INI through QuabeDor.Config.
''' </summary>
Public Class Config
    Inherits QuabeDor.Config

    ''' <summary>
    ''' This build is the Pro version, so the trial limits in frmMain stay in force.
    ''' </summary>
    Public Shared ReadOnly Property IsProVersion As Boolean = True

    Public Shared Property ConvertFormatFromPdf As Integer
        Get
            Return CInt(Val(GetAppConf("ConvertFormatFromPdf")))
        End Get
        Set(value As Integer)
            SetAppConf("ConvertFormatFromPdf", value)
        End Set
    End Property

    Public Shared Property ConvertFormatToPdf As Integer
        Get
            Return CInt(Val(GetAppConf("ConvertFormatToPdf")))
        End Get
        Set(value As Integer)
            SetAppConf("ConvertFormatToPdf", value)
        End Set
    End Property

    Public Shared Property ConvertFormatMergePdf As Integer
        Get
            Return CInt(Val(GetAppConf("ConvertFormatMergePdf")))
        End Get
        Set(value As Integer)
            SetAppConf("ConvertFormatMergePdf", value)
        End Set
    End Property

    ''' <summary>
    ''' The same "OutputFolder" setting that QuabeDor.Config.OutputFolder reads.
    ''' </summary>
    Public Shared Property ConvertOutputFolder As String
        Get
            Return OutputFolder
        End Get
        Set(value As String)
            SetAppConf("OutputFolder", value)
        End Set
    End Property

    ''' <summary>
    ''' Extension by display name; the order is the order of the format list.
    ''' </summary>
    Private Shared ReadOnly m_formats As New Dictionary(Of String, String) From {
        {"Word Document (*.docx)", "docx"}, {"Word 97-2003 Document (*.doc)", "doc"},
        {"PowerPoint Presentation (*.pptx)", "pptx"},
        {"Excel Workbook (*.xlsx)", "xlsx"}, {"Excel 97-2003 Workbook (*.xls)", "xls"},
        {"Web Page (*.html)", "html"}, {"Plain Text (*.txt)", "txt"},
        {"JPEG Image (*.jpg)", "jpg"}, {"PNG Image (*.png)", "png"}, {"PDF Document (*.pdf)", "pdf"}}

    Public Shared Function GetAllowedDragFileExtensions(type As enumConvertType) As String()
        If type = enumConvertType.ToPDF Then
            Return {".doc", ".docx", ".ppt", ".pptx", ".xls", ".xlsx"}
        End If
        Return {".pdf"}
    End Function

    ''' <summary>
    ''' Display names by extension; the Values fill the format list.
    ''' </summary>
    Public Shared Function GetOutputFormats(type As enumConvertType) As Dictionary(Of String, String)
        Return m_formats.Where(Function(f) If(type = enumConvertType.FromPdf, f.Value <> "pdf", f.Value = "pdf")).
            ToDictionary(Function(f) f.Value, Function(f) f.Key)
    End Function

    Public Shared Function GetOutputFormatExtension(displayName As String) As String
        Dim extension As String = String.Empty
        m_formats.TryGetValue(displayName, extension)
        Return extension
    End Function

    Public Shared Function GetOpenFileDialogFilter(type As enumConvertType) As String
        Dim patterns = String.Join(";", GetAllowedDragFileExtensions(type).Select(Function(e) "*" & e))
        Return String.Format("{0} ({1})|{1}", If(type = enumConvertType.ToPDF, "Office Files", "PDF Files"), patterns)
    End Function
End Class
End Namespace

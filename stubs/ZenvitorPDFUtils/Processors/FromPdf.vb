' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' Conversions from PDF, done for real: to Office files by LibreOffice, to text, HTML and images by
' poppler-utils, OCR by tesseract, a PDF's images by pdfimages.

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' PDF to Word (report.pdf -> report.docx or report.doc) with LibreOffice's PDF import.
''' </summary>
Public Class PdfToWord
    Inherits BaseProcessor
    Public Enum OutputType
        Docx
        Doc
    End Enum
    Public Class Options
        Inherits BaseOptions
        Public Property OutputType As OutputType = OutputType.Docx
        Public Property ConvertPriority As enumConvertPriority
    End Class
    Public Shared ReadOnly Property Instance As New PdfToWord

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim ext = options.OutputType.ToString().ToLowerInvariant()
                File.Copy(job.Office(pdf, ext, "writer_pdf_import"), job.OutFile(input.FileName, "." & ext), True)
            End Sub)
    End Function
End Class

''' <summary>
''' PDF to PowerPoint (report.pdf -> report.pptx) with LibreOffice's PDF import.
''' </summary>
Public Class PdfToPPT
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
        Public Property ConvertPriority As enumConvertPriority
    End Class
    Public Shared ReadOnly Property Instance As New PdfToPPT

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages) File.Copy(job.Office(pdf, "pptx", "impress_pdf_import"), job.OutFile(input.FileName, ".pptx"), True))
    End Function
End Class

''' <summary>
''' PDF to Excel (report.pdf -> report.xlsx or report.xls): the text laid out by pdftotext -layout, each line
''' a row, split into cells on runs of two or more spaces, made a sheet by LibreOffice.
''' </summary>
Public Class PdfToExcel
    Inherits BaseProcessor
    Public Enum OutputType
        XLSX
        XLS
    End Enum
    Public Class Options
        Inherits BaseOptions
        Public Property OutputType As OutputType = OutputType.XLSX
        Public Property ConvertPriority As enumConvertPriority
    End Class
    Public Shared ReadOnly Property Instance As New PdfToExcel

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim text = job.Tool("pdftotext", "-layout", "-enc", "UTF-8", pdf, "-")
                Dim rows = text.Split({vbLf, vbFormFeed}, StringSplitOptions.None).
                    Select(Function(line) String.Join(",", Regex.Split(line.Trim(), "\s{2,}").Select(Function(cell) """" & cell.Replace("""", """""") & """")))
                Dim csv = Path.ChangeExtension(pdf, ".csv")
                File.WriteAllLines(csv, rows, New UTF8Encoding(False))
                Dim ext = options.OutputType.ToString().ToLowerInvariant()
                File.Copy(job.Office(csv, ext, "CSV:44,34,76"), job.OutFile(input.FileName, "." & ext), True)
            End Sub)
    End Function
End Class

''' <summary>
''' PDF to HTML (report.pdf -> report.html, its images beside it) with pdftohtml.
''' </summary>
Public Class PdfToHtml
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
        Public Property ConvertPriority As enumConvertPriority
    End Class
    Public Shared ReadOnly Property Instance As New PdfToHtml

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages) job.Tool("pdftohtml", "-s", "-noframes", "-q", pdf, job.OutFile(input.FileName, ".html")))
    End Function
End Class

''' <summary>
''' PDF to text (report.pdf -> report.txt) with pdftotext -layout.
''' </summary>
Public Class PdfToText
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
        Public Property ConvertPriority As enumConvertPriority
    End Class
    Public Shared ReadOnly Property Instance As New PdfToText

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages) job.Tool("pdftotext", "-layout", "-enc", "UTF-8", pdf, job.OutFile(input.FileName, ".txt")))
    End Function
End Class

''' <summary>
''' PDF to one image a page at 150 dpi with pdftoppm: report-3.png for page 3. The args' image_type ("jpg" or
''' "png") wins over OutputType.
''' </summary>
Public Class PdfToImage
    Inherits BaseProcessor
    Public Enum OutputType
        JPG
        PNG
    End Enum
    Public Class Options
        Inherits BaseOptions
        Public Property OutputType As OutputType = OutputType.JPG
    End Class
    Public Shared ReadOnly Property Instance As New PdfToImage

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim png = String.Equals(CStr(job.Arg("image_type", options.OutputType.ToString())), "png", StringComparison.OrdinalIgnoreCase)
                For i = 1 To pages.Count
                    job.Tool("pdftoppm", If(png, "-png", "-jpeg"), "-r", "150", "-f", i.ToString(), "-l", i.ToString(), "-singlefile",
                             pdf, job.OutFile(input.FileName, "-" & pages(i - 1)))
                Next
            End Sub)
    End Function
End Class

''' <summary>
''' Text read from the pages by tesseract (report.pdf -> report.txt); pages rendered at 300 dpi by pdftoppm.
''' </summary>
Public Class OCR
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New OCR

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim text As New StringBuilder
                Dim image = Path.Combine(job.TempDir, "ocr")
                For i = 1 To pages.Count
                    job.Tool("pdftoppm", "-png", "-gray", "-r", "300", "-f", i.ToString(), "-l", i.ToString(), "-singlefile", pdf, image)
                    text.Append(job.Tool("tesseract", image & ".png", "stdout"))
                Next
                File.WriteAllText(job.OutFile(input.FileName, ".txt"), text.ToString())
            End Sub)
    End Function
End Class

''' <summary>
''' The images of a PDF, as they are stored, by pdfimages -all: report-000.jpg, report-001.png...
''' </summary>
Public Class ExtractPDFResource
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New ExtractPDFResource

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages) job.Tool("pdfimages", "-all", pdf, job.OutFile(input.FileName, "")))
    End Function
End Class

End Namespace

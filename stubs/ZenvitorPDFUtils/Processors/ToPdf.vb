' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' Conversions to PDF, done for real: images by img2pdf, Word, PowerPoint and Excel files by LibreOffice.

Imports System.IO

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' The images, one a page in their order, in one PDF named after the first (photo.jpg -> photo.pdf), by img2pdf.
''' </summary>
Public Class ImageToPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New ImageToPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return Run(options, progress, debug,
            Sub(job)
                Dim pdf = Path.Combine(job.TempDir, "images.pdf")
                job.Tool("img2pdf", options.InputFiles.Select(Function(f) f.FileName).Concat({"-o", pdf}).ToArray())
                job.CopyPages(pdf, "", job.PageRange, job.OutFile(options.InputFiles(0).FileName, ".pdf"))
            End Sub)
    End Function
End Class

''' <summary>
''' Word to PDF with LibreOffice (report.docx -> report.pdf).
''' </summary>
Public Class WordToPdf
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New WordToPdf

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunOfficeToPdf(options, progress, debug)
    End Function
End Class

''' <summary>
''' PowerPoint to PDF with LibreOffice (slides.pptx -> slides.pdf).
''' </summary>
Public Class PPTToPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New PPTToPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunOfficeToPdf(options, progress, debug)
    End Function
End Class

''' <summary>
''' Excel to PDF with LibreOffice (sheet.xlsx -> sheet.pdf).
''' </summary>
Public Class ExcelToPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New ExcelToPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunOfficeToPdf(options, progress, debug)
    End Function
End Class

End Namespace

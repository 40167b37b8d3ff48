' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' Merge, split, rotate, compress, protect, unlock, stamp and edit PDFs, done for real by qpdf.

Imports System.IO
Imports Newtonsoft.Json.Linq

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' The inputs' wanted pages, in the inputs' order, in one PDF named after the first: report-merged.pdf.
''' </summary>
Public Class MergePDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
        ''' <summary>
        ''' The most pages the merged PDF keeps; 0 for no limit.
        ''' </summary>
        Public Property LimitedPagesCount As Integer = 0
    End Class
    Public Shared ReadOnly Property Instance As New MergePDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return Run(options, progress, debug,
            Sub(job)
                Dim parts As New List(Of String)
                For Each input As InputFileInfo In options.InputFiles
                    job.Report(parts.Count * 100 \ options.InputFiles.Length)
                    parts.Add(Path.Combine(job.TempDir, parts.Count & ".pdf"))
                    job.CopyPages(input.FileName, input.Password, job.PageRange, parts.Last())
                Next
                Dim merged = Path.Combine(job.TempDir, "merged.pdf")
                job.Tool("qpdf", {"--empty", "--pages"}.Concat(parts).Concat({"--", merged}).ToArray())
                job.CopyPages(merged, "", If(options.LimitedPagesCount > 0, "1-" & options.LimitedPagesCount, ""),
                              job.OutFile(options.InputFiles(0).FileName, "-merged.pdf"))
            End Sub)
    End Function
End Class

''' <summary>
''' One PDF a page with qpdf: report-3.pdf for page 3.
''' </summary>
Public Class SplitPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New SplitPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                For i = 1 To pages.Count
                    job.Tool("qpdf", pdf, "--pages", ".", i.ToString(), "--", job.OutFile(input.FileName, "-" & pages(i - 1) & ".pdf"))
                Next
            End Sub)
    End Function
End Class

''' <summary>
''' Every page turned by the args' angle (default 90, clockwise) with qpdf --rotate.
''' </summary>
Public Class RotatePDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New RotatePDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim angle = CInt(job.Arg("angle", 90))
                job.Tool("qpdf", pdf, "--rotate=" & If(angle < 0, "", "+") & angle, "--", job.OutFile(input.FileName, ".pdf"))
            End Sub)
    End Function
End Class

''' <summary>
''' Streams recompressed at the highest level, objects packed into object streams, images optimised: qpdf.
''' </summary>
Public Class CompressPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New CompressPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                job.Tool("qpdf", pdf, "--recompress-flate", "--compression-level=9", "--object-streams=generate", "--optimize-images",
                         "--", job.OutFile(input.FileName, ".pdf"))
            End Sub)
    End Function
End Class

''' <summary>
''' Encrypted (AES-256) with the args' password as user and owner password, by qpdf.
''' </summary>
Public Class ProtectPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New ProtectPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim password = CStr(job.Arg("password", ""))
                If password = "" Then Throw New ArgumentException("The args give no password")
                job.Tool("qpdf", pdf, "--encrypt", password, password, "256", "--", job.OutFile(input.FileName, ".pdf"))
            End Sub)
    End Function
End Class

''' <summary>
''' The PDF saved without encryption, opened with the input's password.
''' </summary>
Public Class UnlockPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New UnlockPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug, Sub(job, input, pdf, pages) File.Copy(pdf, job.OutFile(input.FileName, ".pdf"), True))
    End Function
End Class

''' <summary>
''' AddWatermark: the args' text across every page, diagonal, in translucent grey. AddPageNumber: each page's
''' number in the PDF made, at the bottom centre. Laid over the pages with qpdf --overlay.
''' </summary>
Public Class StampPdf
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
        Public Property ActionType As Actions.enumActionType
    End Class
    Public Shared ReadOnly Property Instance As New StampPdf

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim content As Func(Of Integer, Double, Double, String)
                If options.ActionType = Actions.enumActionType.AddPageNumber Then
                    content = Function(n, w, h) TextOp(n.ToString(), 10, String.Format("1 0 0 1 {0} 20", Num((w - TextWidth(n.ToString(), 10)) / 2)))
                ElseIf options.ActionType = Actions.enumActionType.AddWatermark Then
                    Dim text = CStr(job.Arg("text", ""))
                    If text = "" Then Throw New ArgumentException("The args give no watermark text")
                    content = Function(n, w, h)
                                  ' 45 degrees through the page centre, at most 72 pt, fitted to the diagonal.
                                  Dim size = Math.Min(72, 0.7 * Math.Sqrt(w * w + h * h) / TextWidth(text, 1))
                                  Dim c = Math.Sqrt(0.5), dx = TextWidth(text, size) / 2, dy = size * 0.35
                                  Return "q 0.5 g /A gs " & TextOp(text, size, String.Format("{0} {0} {1} {0} {2} {3}", Num(c), Num(-c),
                                      Num(w / 2 - (dx - dy) * c), Num(h / 2 - (dx + dy) * c))) & "Q" & vbLf
                              End Function
                Else
                    Throw New ArgumentException("StampPdf takes AddWatermark or AddPageNumber, not " & options.ActionType.ToString())
                End If
                job.Overlay(pdf, content, job.OutFile(input.FileName, ".pdf"))
            End Sub)
    End Function
End Class

''' <summary>
''' The texts that the args give placed on the pages they name, e.g.
''' "texts": [{"page": 1, "text": "Approved", "x": 72, "y": 720, "size": 12}] (page as numbered in the input;
''' x, y in points from the lower left corner; size defaults to 12). Laid over with qpdf --overlay.
''' </summary>
Public Class EditPDF
    Inherits BaseProcessor
    Public Class Options
        Inherits BaseOptions
    End Class
    Public Shared ReadOnly Property Instance As New EditPDF

    Public Function Convert(options As Options, progress As EventHandler(Of ProgressEventArgs), Optional debug As EventHandler(Of Object) = Nothing) As ProcessResult
        Return RunEachPdf(options, progress, debug,
            Sub(job, input, pdf, pages)
                Dim texts = TryCast(job.Arg("texts", Nothing), JArray)
                If texts Is Nothing OrElse texts.Count = 0 Then Throw New ArgumentException("The args give no texts")
                ' A text goes on the page of the copy that holds its page of the input.
                Dim content As Func(Of Integer, Double, Double, String) = Function(n, w, h) String.Concat(
                    From t In texts Where CInt(t("page")) = pages(n - 1)
                    Select TextOp(CStr(t("text")), If(CType(t("size"), Double?), 12), String.Format("1 0 0 1 {0} {1}", Num(CDbl(t("x"))), Num(CDbl(t("y"))))))
                job.Overlay(pdf, content, job.OutFile(input.FileName, ".pdf"))
            End Sub)
    End Function
End Class

End Namespace

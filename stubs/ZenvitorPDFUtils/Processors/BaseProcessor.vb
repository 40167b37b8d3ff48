' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' The processors' shared work, done for real by qpdf, poppler-utils, img2pdf, tesseract and LibreOffice.

Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' The shared work of the processors. The work itself is done by Debian's tools, run as processes (qpdf,
''' poppler-utils, img2pdf, tesseract, LibreOffice). A PDF input is first copied, decrypted with its password,
''' to a temporary file holding only the wanted pages: the page range, and while Settings.AppActivated is
''' False only pages 1 to 5 of it.
''' </summary>
Public MustInherit Class BaseProcessor
    Private Const TrialPages As Integer = 5

    Public Class BaseOptions
        Public Property InputFiles As InputFileInfo()
        Public Property OutputDir As String = String.Empty
        ''' <summary>
        ''' For example "1-5" or "1,3,6-9". Empty takes the args' page_range, and when that is empty too, all pages.
        ''' </summary>
        Public Property PageRange As String = String.Empty
        ''' <summary>
        ''' The action's args from the task (Args.GetArgs(Nothing)).
        ''' </summary>
        Public Property Args As JObject = Nothing
    End Class

    ''' <summary>
    ''' One Convert call. The processors are shared instances, so nothing of a call is kept on them.
    ''' </summary>
    Protected Class Job
        Public ReadOnly Options As BaseOptions
        Public ReadOnly TempDir As String = Path.Combine(Path.GetTempPath(), "pdfutils-" & Guid.NewGuid().ToString("N"))
        Private ReadOnly m_sender As Object
        Private ReadOnly m_progress As EventHandler(Of ProgressEventArgs)
        Private ReadOnly m_debug As EventHandler(Of Object)

        Public Sub New(sender As Object, options As BaseOptions, progress As EventHandler(Of ProgressEventArgs), debug As EventHandler(Of Object))
            m_sender = sender
            Me.Options = options
            m_progress = progress
            m_debug = debug
        End Sub

        Public Sub Report(percent As Integer)
            If m_progress IsNot Nothing Then m_progress(m_sender, New ProgressEventArgs With {.Progress = percent})
        End Sub

        ''' <summary>
        ''' Runs a tool and returns its output; the command line (passwords masked) goes to the debug handler.
        ''' </summary>
        Public Function Tool(exe As String, ParamArray args As String()) As String
            If m_debug IsNot Nothing Then
                Dim secret = Function(i As Integer) args(i).StartsWith("--password=") OrElse
                                                     (i > 0 AndAlso args(i - 1) = "--encrypt") OrElse (i > 1 AndAlso args(i - 2) = "--encrypt")
                m_debug(m_sender, exe & " " & String.Join(" ", args.Select(Function(a, i) If(secret(i), "***", a))))
            End If
            Return RunTool(exe, args)
        End Function

        ''' <summary>
        ''' The action's arg named key as a plain value (a list as its JSON token), fallback when missing.
        ''' </summary>
        Public Function Arg(key As String, fallback As Object) As Object
            Dim token As JToken = Nothing
            If Options.Args Is Nothing OrElse Not Options.Args.TryGetValue(key, token) OrElse token.Type = JTokenType.Null Then Return fallback
            Return Processors.Args.Plain(token)
        End Function

        Public ReadOnly Property PageRange As String
            Get
                If Not String.IsNullOrEmpty(Options.PageRange) Then Return Options.PageRange
                Return CStr(Arg("page_range", String.Empty))
            End Get
        End Property

        ''' <summary>
        ''' Copies the pages of source that range and the trial limit leave, decrypted with password, to target;
        ''' returns their numbers in source.
        ''' </summary>
        Public Function CopyPages(source As String, password As String, range As String, target As String) As List(Of Integer)
            Dim pages = SelectPages(range, PageCount(source, password))
            If pages.Count = 0 Then Throw New ArgumentException(String.Format("No page of the range ""{0}"" is in {1}", range, source))
            Tool("qpdf", "--password=" & password, "--decrypt", source, "--pages", ".", String.Join(",", pages), "--", target)
            Return pages
        End Function

        ''' <summary>
        ''' The file in OutputDir named after input with suffix (".docx", "-3.png"...), never input itself.
        ''' </summary>
        Public Function OutFile(input As String, suffix As String) As String
            Dim name = Path.GetFileNameWithoutExtension(input)
            Dim target = Path.Combine(Options.OutputDir, name & suffix)
            If String.Equals(Path.GetFullPath(target), Path.GetFullPath(input), StringComparison.OrdinalIgnoreCase) Then
                target = Path.Combine(Options.OutputDir, name & "-out" & suffix)
            End If
            Return target
        End Function

        ''' <summary>
        ''' Converts source with LibreOffice to format ("pdf", "docx"...), read with the import filter when given;
        ''' returns the file made in TempDir.
        ''' </summary>
        Public Function Office(source As String, format As String, Optional filter As String = Nothing) As String
            Dim outDir = Path.Combine(TempDir, "office")
            Dim args As New List(Of String) From {"--headless", "-env:UserInstallation=" & New Uri(Path.Combine(TempDir, "profile")).AbsoluteUri}
            If filter IsNot Nothing Then args.Add("--infilter=" & filter)
            args.AddRange({"--convert-to", format, "--outdir", outDir, source})
            Tool("soffice", args.ToArray())
            Dim made = Path.Combine(outDir, Path.GetFileNameWithoutExtension(source) & "." & format)
            If Not File.Exists(made) Then Throw New IOException("LibreOffice could not convert " & source)
            Return made
        End Function

        ''' <summary>
        ''' Lays content over each page of pdf into target. content(n, width, height) gives the PDF drawing
        ''' operators for page n (see TextOp) in points from the lower left corner of the page as it is shown.
        ''' </summary>
        Public Sub Overlay(pdf As String, content As Func(Of Integer, Double, Double, String), target As String)
            Dim sizes = Regex.Matches(Tool("pdfinfo", "-f", "1", "-l", Integer.MaxValue.ToString(), pdf), "size: +([\d.]+) x ([\d.]+).*\n.*rot: +(\d+)")
            Dim objects As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"
            }
            Dim kids As New List(Of String)
            For n = 1 To sizes.Count
                ' qpdf turns the overlay with a turned page, so it is drawn as the page is seen.
                Dim size = sizes(n - 1).Groups
                Dim turned = CInt(size(3).Value) Mod 180 = 90
                Dim w = Double.Parse(size(If(turned, 2, 1)).Value, CultureInfo.InvariantCulture)
                Dim h = Double.Parse(size(If(turned, 1, 2)).Value, CultureInfo.InvariantCulture)
                Dim stream = content(n, w, h)
                kids.Add(String.Format("{0} 0 R", objects.Count + 1))
                objects.Add(String.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R >> " &
                                          "/ExtGState << /A << /ca 0.35 >> >> >> /Contents {2} 0 R >>", Num(w), Num(h), objects.Count + 2))
                objects.Add(String.Format("<< /Length {0} >>{1}stream{1}{2}{1}endstream", stream.Length, vbLf, stream))
            Next
            objects(1) = String.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", String.Join(" ", kids), kids.Count)

            Dim text As New StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objects.Count - 1
                offsets.Add(text.Length)
                text.AppendFormat("{0} 0 obj{1}{2}{1}endobj{1}", i + 1, vbLf, objects(i))
            Next
            Dim xref = text.Length
            text.AppendFormat("xref{0}0 {1}{0}0000000000 65535 f {0}", vbLf, objects.Count + 1)
            For Each offset In offsets
                text.AppendFormat("{0:D10} 00000 n {1}", offset, vbLf)
            Next
            text.AppendFormat("trailer{0}<< /Size {1} /Root 1 0 R >>{0}startxref{0}{2}{0}%%EOF{0}", vbLf, objects.Count + 1, xref)
            Dim stamp = Path.Combine(TempDir, "stamp.pdf")
            File.WriteAllBytes(stamp, Encoding.GetEncoding(28591).GetBytes(text.ToString()))
            Tool("qpdf", pdf, "--overlay", stamp, "--", target)
        End Sub
    End Class

    ''' <summary>
    ''' PDF operators drawing text in Helvetica at size, placed by the text matrix ("a b c d x y"). Characters
    ''' beyond Latin-1 are drawn as "?".
    ''' </summary>
    Protected Shared Function TextOp(text As String, size As Double, matrix As String) As String
        Dim latin = New String(text.Select(Function(c) If(AscW(c) > 255, "?"c, c)).ToArray())
        Return String.Format("BT /F1 {0} Tf {1} Tm ({2}) Tj ET{3}", Num(size), matrix,
                             latin.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)"), vbLf)
    End Function

    ''' <summary>
    ''' About how wide text is in Helvetica at size.
    ''' </summary>
    Protected Shared Function TextWidth(text As String, size As Double) As Double
        Return text.Length * size * 0.55
    End Function

    Protected Shared Function Num(value As Double) As String
        Return value.ToString("0.##", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Runs work in a fresh temporary folder after making OutputDir; any exception becomes a failed result.
    ''' </summary>
    Protected Function Run(options As BaseOptions, progress As EventHandler(Of ProgressEventArgs), debug As EventHandler(Of Object),
                           work As Action(Of Job)) As ProcessResult
        Dim result As New ProcessResult
        Dim job As Job = Nothing
        Try
            job = New Job(Me, options, progress, debug)
            If options.InputFiles Is Nothing OrElse options.InputFiles.Length = 0 Then Throw New ArgumentException("There is no input file")
            Directory.CreateDirectory(options.OutputDir)
            Directory.CreateDirectory(job.TempDir)
            work(job)
            job.Report(100)
            result.State = EnumState.Success
        Catch ex As Exception
            result.Exception = ex
        Finally
            If job IsNot Nothing AndAlso Directory.Exists(job.TempDir) Then Directory.Delete(job.TempDir, True)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Run with work called for each input in turn, progress reported before each.
    ''' </summary>
    Protected Function RunEach(options As BaseOptions, progress As EventHandler(Of ProgressEventArgs), debug As EventHandler(Of Object),
                               work As Action(Of Job, InputFileInfo)) As ProcessResult
        Return Run(options, progress, debug,
            Sub(job)
                For i = 0 To options.InputFiles.Length - 1
                    job.Report(i * 100 \ options.InputFiles.Length)
                    work(job, options.InputFiles(i))
                Next
            End Sub)
    End Function

    ''' <summary>
    ''' RunEach for PDF inputs: work gets the input, its decrypted copy with the wanted pages only, and the
    ''' numbers those pages have in the input.
    ''' </summary>
    Protected Function RunEachPdf(options As BaseOptions, progress As EventHandler(Of ProgressEventArgs), debug As EventHandler(Of Object),
                                  work As Action(Of Job, InputFileInfo, String, List(Of Integer))) As ProcessResult
        Return RunEach(options, progress, debug,
            Sub(job, input)
                Dim pdf = Path.Combine(job.TempDir, Path.GetFileNameWithoutExtension(input.FileName) & ".pdf")
                Dim pages = job.CopyPages(input.FileName, input.Password, job.PageRange, pdf)
                work(job, input, pdf, pages)
            End Sub)
    End Function

    ''' <summary>
    ''' RunEach for Word, PowerPoint and Excel inputs: LibreOffice makes the PDF, the wanted pages are kept.
    ''' </summary>
    Protected Function RunOfficeToPdf(options As BaseOptions, progress As EventHandler(Of ProgressEventArgs), debug As EventHandler(Of Object)) As ProcessResult
        Return RunEach(options, progress, debug,
            Sub(job, input) job.CopyPages(job.Office(input.FileName, "pdf"), "", job.PageRange, job.OutFile(input.FileName, ".pdf")))
    End Function

    ''' <summary>
    ''' The page numbers that range (empty: all) names within 1..count; while the app is not activated only
    ''' those up to 5.
    ''' </summary>
    Private Shared Function SelectPages(range As String, count As Integer) As List(Of Integer)
        If String.IsNullOrWhiteSpace(range) Then range = "1-" & count
        Dim pages As New List(Of Integer)
        For Each part In range.Split(","c)
            Dim ends = part.Split("-"c)
            Dim first = Integer.Parse(ends(0).Trim()), last = Integer.Parse(ends(ends.Length - 1).Trim())
            For p = first To last Step If(first <= last, 1, -1)
                If p >= 1 AndAlso p <= count AndAlso (Settings.AppActivated OrElse p <= TrialPages) Then pages.Add(p)
            Next
        Next
        Return pages
    End Function

    ''' <summary>
    ''' The page count of a PDF opened with password; a PasswordException when the password does not open it.
    ''' </summary>
    Friend Shared Function PageCount(file As String, password As String) As Integer
        Try
            Return Integer.Parse(RunTool("qpdf", "--password=" & password, "--show-npages", file).Trim())
        Catch ex As Exception When ex.Message.Contains("invalid password")
            Throw New PasswordException(file)
        End Try
    End Function

    ''' <summary>
    ''' Runs exe with args and returns its standard output; a non-zero exit (qpdf's 3, warnings only, aside)
    ''' throws with the error output.
    ''' </summary>
    Friend Shared Function RunTool(exe As String, ParamArray args As String()) As String
        ' Mono splits Arguments like a POSIX shell: double quotes, with \ " $ ` escaped inside them.
        Dim line = String.Join(" ", args.Select(Function(a) """" & Regex.Replace(a, "([\\""$`])", "\$1") & """"))
        Dim info As New ProcessStartInfo(exe, line) With {
            .UseShellExecute = False,
            .CreateNoWindow = True,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True,
            .StandardOutputEncoding = Encoding.UTF8,
            .StandardErrorEncoding = Encoding.UTF8
        }
        Using p = Process.Start(info)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 AndAlso Not (exe = "qpdf" AndAlso p.ExitCode = 3) Then
                Throw New Exception(String.Format("{0} failed ({1}): {2}", exe, p.ExitCode, errors.Result.Trim()))
            End If
            Return output
        End Using
    End Function
End Class

End Namespace

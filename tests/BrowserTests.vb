Imports CefSharp.WinForms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Zenvitor.CommUtilities

''' <summary>
''' The jobs of the browser window, QuabeDor.frmMain, asked for as its page asks: JSON requests to
''' the AppObject that the window registers with the browser.
''' </summary>
Public Class BrowserTests
    ''' <summary>
    ''' Shared, so it keeps counting across the test class's instances; each RunTask call gets a
    ''' distinct id and output folder (task1, task2, ...) for the whole run, not one per test.
    ''' </summary>
    Private Shared m_tasks As Integer = 0
    ''' <summary>
    ''' The window is read and changed only through the Ui helpers in these tests, never touched
    ''' directly from the test thread.
    ''' </summary>
    Private ReadOnly f As QuabeDor.frmMain = Ui.Browser

    Private Function Browser() As ChromiumWebBrowser
        ' Single throws unless the window holds exactly one browser control, so a test fails at
        ' once rather than talking to the wrong control.
        Return Ui.Get(Function() f.Controls.OfType(Of ChromiumWebBrowser)().Single())
    End Function

    ''' <summary>
    ''' Sends a request from a thread of its own, as the browser does, without waiting, so that a test
    ''' can answer the dialog it opens; the function returned waits for the reply.
    ''' </summary>
    Private Function Send(action As String, Optional data As Object = Nothing) As Func(Of JObject)
        ' The cast throws InvalidCastException if the object registered as AppObject is of another
        ' type.
        Dim app = CType(Browser().JsObjects("AppObject"), QuabeDor.CEF.AppObject)
        ' The anonymous member takes the variable's name, so a call with no data serializes as
        ' {"action":"move-window","data":{}}; data is never null in the request.
        Dim request = JsonConvert.SerializeObject(New With {action, .data = If(data, New Object())})
        ' Request runs on a pool thread, not the test thread; a request that opens a modal dialog
        ' blocks there while the test finds and closes the dialog, and only then calls the
        ' returned function.
        Dim reply = Threading.Tasks.Task.Run(Function() app.Request(request))
        Return Function()
                   ' After three minutes with no reply this throws TimeoutException; if Request
                   ' itself threw, Wait rethrows that wrapped in an AggregateException.
                   If Not reply.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException()
                   Return JObject.Parse(reply.Result)
               End Function
    End Function

    Private Function Ask(action As String, Optional data As Object = Nothing) As JToken
        ' Sends and waits at once; the JObject indexer gives Nothing when the reply has no data
        ' member.
        Return Send(action, data)()("data")
    End Function

    ''' <summary>
    ''' Starts a task in an output folder of its own and waits for its last state.
    ''' </summary>
    Private Function RunTask(action As String, inputs As String(), Optional args As Object = Nothing,
                             Optional password As String = "") As JToken
        ' Incremented before use, so the first task is task1 and each call writes into an empty
        ' folder; later asserts read that folder through QuabeDor.Config.OutputFolder.
        m_tasks += 1
        QuabeDor.Config.SetAppConf("OutputFolder", Path.Combine(Ui.Work, "task" & m_tasks))
        Dim id = "task" & m_tasks
        ' Every input file gets the same password, and args default to an empty object, so the
        ' request always carries both members.
        Ask("start-task", New With {.task_id = id, action, .args = If(args, New Object()),
                                    .input = inputs.Select(Function(i) New With {.file = i, password}).ToArray()})
        Dim state As JToken = Nothing
        ' The lambda keeps the latest reply in state, which is what RunTask returns.
        Ui.WaitFor(Function()
                       state = Ask("query-task", New With {.task_id = id})
                       ' Progress 100 alone does not end the wait: {progress:100,
                       ' state_desc:"ConvertProgress"} keeps polling, while {progress:100,
                       ' state_desc:"Success"} or a failed state ends it.
                       Return state.Value(Of Integer)("progress") = 100 AndAlso state.Value(Of String)("state_desc") <> "ConvertProgress"
                   End Function)
        Return state
    End Function

    ''' <summary>
    ''' The id that the page gives a file: its time window, then the hash of its name, size and time.
    ''' </summary>
    Private Shared Function FileId(file As String) As String
        Dim info As New FileInfo(file)
        ' Only the file name is hashed, not its folder, so files with the same name, size and
        ' write time in two folders get the same id; LastWriteTime is local time formatted to
        ' fourteen digits.
        Return "1-0-99999999999999-" & Utils.MD5(info.Name & info.Length & info.LastWriteTime.ToString("yyyyMMddHHmmss"))
    End Function

    ''' <summary>
    ''' Declare binds straight to Xlib; Long matches C long and Atom on 64-bit Linux, where each
    ''' field of the event below takes eight bytes.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, onlyIfExists As Boolean) As Long
    Private Declare Function XSendEvent Lib "libX11.so.6" (display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, message As Long()) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (display As IntPtr) As Integer

    ''' <summary>
    ''' Asks a window to close as a window manager does, with the WM_DELETE_WINDOW message.
    ''' </summary>
    Private Shared Sub CloseWindow(window As Long)
        ' A null display name makes XOpenDisplay use the DISPLAY environment variable.
        Dim display = XOpenDisplay(IntPtr.Zero)
        ' 24 longs are 192 bytes, the size of an XEvent on 64-bit; indexes follow
        ' XClientMessageEvent: type, serial, send_event, display, window, message_type, format,
        ' then the data longs.
        Dim message(23) As Long
        message(0) = 33 ' ClientMessage
        message(2) = 1
        message(3) = display.ToInt64()
        message(4) = window
        message(5) = XInternAtom(display, "WM_PROTOCOLS", False)
        ' Format 32 tells the receiver to read the data as longs, where data.l[0] holds the
        ' WM_DELETE_WINDOW atom.
        message(6) = 32
        message(7) = XInternAtom(display, "WM_DELETE_WINDOW", False)
        ' With event mask 0 and no propagation, the event goes only to the client that created the
        ' window.
        XSendEvent(display, New IntPtr(window), False, IntPtr.Zero, message)
        ' Xlib buffers requests; without the flush the message may not reach the server before the
        ' test waits for the exit.
        XFlush(display)
    End Sub

    <Fact>
    Public Sub StartShowsThePageWithAppObjectAndTheWindowKeepsItsSize()
        Assert.Equal(QuabeDor.Config.IndexFile, Browser().Address)
        ' The page shipped beside the program must call AppObject.request, the object checked on
        ' the next line.
        Assert.Contains("AppObject.request", File.ReadAllText(Path.Combine(Ui.Data, "..", "resources", "index.html")))
        Assert.IsType(Of QuabeDor.CEF.AppObject)(Browser().JsObjects("AppObject"))

        ' The program itself, started as a user starts it, with a config folder of its own.
        Dim configs = Path.Combine(Ui.Work, "started")
        ' The started program reads this ini because XDG_CONFIG_HOME points at configs; 1000x700
        ' is written first so the test sees the window open at the stored size.
        Dim ini = Path.Combine(configs, "PDFConverter", "config.ini")
        Utils.INI.WriteINI("Main", "MainWindowSize", "1000x700", ini)
        Dim caption = Ui.Get(Function() f.Text)
        ' Renaming this process's window leaves the started program's window as the only one whose
        ' title matches ^caption$ in the xdotool search.
        Ui.Do(Sub() f.Text = "in this process")
        ' UseShellExecute must be False for EnvironmentVariables to apply to the child process.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Ui.Data, "..", "App.exe") & """ QuabeDor") With {.UseShellExecute = False}
        start.EnvironmentVariables("XDG_CONFIG_HOME") = configs
        Using app = Process.Start(start)
            ' --sync blocks until a matching visible window exists; the output is the window id
            ' with a trailing newline, hence Trim.
            Dim window = Ui.Run("xdotool", "search", "--sync", "--onlyvisible", "--name", "^" & caption & "$").Trim()
            Ui.WaitFor(Function() Ui.Run("xdotool", "getwindowgeometry", window).Contains("1000x700"), 30)
            Ui.Run("xdotool", "windowsize", window, "1100", "750")
            Ui.WaitFor(Function() Ui.Run("xdotool", "getwindowgeometry", window).Contains("1100x750"), 30)
            Threading.Thread.Sleep(1000)
            ' Closing with WM_DELETE_WINDOW instead of killing the process lets it run its close
            ' handling, which the last assertion relies on.
            CloseWindow(Long.Parse(window))
            Assert.True(app.WaitForExit(30000))
        End Using
        ' The size set with xdotool must have replaced the 1000x700 written before the start.
        Assert.Equal("1100x750", Utils.INI.GetINI("Main", "MainWindowSize", "", ini))
    End Sub

    <Fact>
    Public Sub TheWindowRequestsChangeTheWindow()
        ' Each reply's action is the request's action with "response-" in front.
        Assert.Equal("response-move-window", Send("move-window")().Value(Of String)("action"))

        ' The window must be changed on its own thread: Mono then refuses a change from the browser's.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            ' The reply gives the state that the window reports; a window manager carries the state out.
            For Each action In {"maximize-window", "minimize-window", "normalize-window"}
                Dim reply = Ask(action)
                Assert.Equal(Ui.Get(Function() f.WindowState.ToString()), reply.Value(Of String)("value"))
            Next
            ' Border 1 gives a sizable frame and border 0 none, per the two assertions.
            Ask("border-window", New With {.border = 1})
            Assert.Equal(FormBorderStyle.Sizable, Ui.Get(Function() f.FormBorderStyle))
            Ask("border-window", New With {.border = 0})
            Assert.Equal(FormBorderStyle.None, Ui.Get(Function() f.FormBorderStyle))

            Assert.True(Ui.Closes(f, Sub() Send("close-window")()))
        Finally
            ' Restored in Finally so a failed assertion does not leave the cross-thread check on
            ' for later tests.
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
    End Sub

    <Fact>
    Public Sub OpenUrlAppInfoAndTheConfig()
        ' Called before the open-url requests so the next Ui.Opened() result can be compared with
        ' exactly the one item each request opens.
        Ui.Opened(0)
        Ask("open-url", New With {.url = "https://www.example.com/page"})
        Assert.Equal({"https://www.example.com/page"}, Ui.Opened())
        ' An empty url opens the output folder instead of a page, as the next assertion expects.
        Ask("open-url", New With {.url = ""})
        Assert.Equal({QuabeDor.Config.OutputFolder}, Ui.Opened())

        Dim info = Ask("get-app-info")
        Assert.Contains(QuabeDor.Config.AppVersion, info("appInfo").ToString())
        Assert.Contains(QuabeDor.Config.AppInfo.SupportUrl, info("urlInfo").ToString())
        Assert.True(info("passportInfo").Value(Of Boolean)("is_expired"))

        ' Changing Language through set-config reaches both Lang and CommInfo.AppInfo; it is set
        ' back to English at the end so later tests compare English texts.
        Assert.True(Ask("set-config", New With {.key = "Language", .value = "Deutsch"}).Value(Of Boolean)("status"))
        Assert.Equal("Deutsch", Ask("get-config", New With {.key = "Language"}).Value(Of String)("value"))
        Assert.Equal("Deutsch", Lang.CurrentLanguageName)
        Assert.Equal("Deutsch", CommInfo.AppInfo.Language)
        Ask("set-config", New With {.key = "Language", .value = "English"})
    End Sub

    <Fact>
    Public Sub DownloadsIntoTheOutputFolderStopsAndRefusesANameOutsideIt()
        ' Port 0 lets the system pick a free port; the listener is stopped at once so HttpListener
        ' can take that port.
        Dim port = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        port.Start()
        Dim url = "http://127.0.0.1:" & CType(port.LocalEndpoint, Net.IPEndPoint).Port & "/"
        port.Stop()
        ' 300000 bytes cycling 0 to 250; a chunk lost, repeated or misplaced in the download
        ' changes the bytes compared later.
        Dim content = Enumerable.Range(0, 300000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim server As New Net.HttpListener()
        server.Prefixes.Add(url)
        server.Start()
        Threading.Tasks.Task.Run(Sub()
                                     Do While server.IsListening
                                         Dim context = server.GetContext()
                                         ' Each request is served on its own task, so the slow one
                                         ' does not hold up the others.
                                         Threading.Tasks.Task.Run(Sub()
                                                                      ' The declared length is the full 300000 bytes while
                                                                      ' only the first 1000 go out at once; for /slow the
                                                                      ' client then waits on an open response.
                                                                      context.Response.ContentLength64 = content.Length
                                                                      context.Response.OutputStream.Write(content, 0, 1000)
                                                                      ' The slow file never ends unless the client stops it.
                                                                      If context.Request.Url.AbsolutePath = "/slow" Then Threading.Thread.Sleep(60000)
                                                                      context.Response.OutputStream.Write(content, 1000, content.Length - 1000)
                                                                      context.Response.Close()
                                                                  End Sub)
                                     Loop
                                 End Sub)
        Try
            ' The download state name comes back in the reply's Item3 member, such as Running,
            ' Completed or Failure.
            Dim query = Function(id As String) Ask("query-download", New With {.task_id = id}).Value(Of String)("Item3")
            Ask("start-download", New With {.task_id = "d1", .url = url & "file", .filename = "file.bin"})
            Ui.WaitFor(Function() query("d1") <> "Running", 60)
            Assert.Equal("Completed", query("d1"))
            Assert.Equal(content, File.ReadAllBytes(Path.Combine(QuabeDor.Config.OutputFolder, "file.bin")))

            ' A name climbing out of the output folder is refused in the start reply itself, and
            ' nothing is written one folder up.
            Assert.Equal("Failure", Ask("start-download", New With {.task_id = "d2", .url = url & "file", .filename = "../outside.bin"}).Value(Of String)("Item3"))
            Assert.False(File.Exists(Path.Combine(QuabeDor.Config.OutputFolder, "..", "outside.bin")))

            Ask("start-download", New With {.task_id = "d3", .url = url & "slow", .filename = "slow.bin"})
            ' Stopped while the server sleeps after the first 1000 bytes, so the download ends as
            ' Failure instead of Completed.
            Ask("stop-download", New With {.task_id = "d3"})
            Ui.WaitFor(Function() query("d3") <> "Running", 30)
            Assert.Equal("Failure", query("d3"))
        Finally
            ' Stopping the server ends the IsListening loop of the accept task.
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EveryActionOfATaskWritesItsFiles()
        Dim sample = Ui.Sample("sample.pdf")
        ' Pages are split at form feeds; on page three the sample's own "Page 3 of sample" is
        ' removed, so a remaining "3" can only come from an added page number.
        Dim pageNumbers = Function(text As String) text.Split(ChrW(12))(2).Replace("Page 3 of sample", "").Contains("3")
        ' Each case gives the action, its inputs, its args, the file it must write and an optional
        ' check; outputs such as sample-5.png and sample-5.pdf and the Page 5/Page 6 text check
        ' follow the five-page limit that applies while the program is not activated.
        Dim cases As New List(Of (Action As String, Inputs As String(), Args As Object, Output As String, Check As Func(Of String, Boolean))) From {
            ("pdf2word", {sample}, Nothing, "sample.docx", Nothing),
            ("pdf2ppt", {sample}, Nothing, "sample.pptx", Nothing),
            ("pdf2excel", {sample}, Nothing, "sample.xlsx", Nothing),
            ("pdf2html", {sample}, Nothing, "sample.html", Function(out) File.ReadAllText(out).Replace("&#160;", " ").Contains("Page 1 of sample")),
            ("pdf2text", {sample}, Nothing, "sample.txt", Function(out) File.ReadAllText(out).Contains("Page 5 of sample") AndAlso Not File.ReadAllText(out).Contains("Page 6")),
            ("pdf2image", {sample}, New With {.image_type = "png"}, "sample-5.png", Nothing),
            ("merge-pdf", {Ui.Sample("second.pdf"), sample}, Nothing, "second-merged.pdf", Function(out) Ui.PdfText(out).IndexOf("Second file page 2") < Ui.PdfText(out).IndexOf("Page 1 of sample")),
            ("image2pdf", {Ui.Sample("image.png")}, Nothing, "image.pdf", Function(out) Ui.Run("qpdf", "--show-npages", out).Trim() = "1"),
            ("split-pdf", {sample}, Nothing, "sample-5.pdf", Function(out) Not File.Exists(out.Replace("-5", "-6"))),
            ("compress-pdf", {sample}, Nothing, "sample.pdf", Function(out) Ui.PdfText(out).Contains("Page 1 of sample")),
            ("unlock-pdf", {Ui.Sample("protected.pdf")}, Nothing, "protected.pdf", Function(out) Ui.PdfText(out).Contains("Page 1 of sample")),
            ("protect-pdf", {sample}, New With {.password = "pw"}, "sample.pdf", Function(out) Ui.Run("qpdf", "--show-encryption", "--password=pw", out).Contains("User password = pw")),
            ("rotate-pdf", {sample}, New With {.angle = 90}, "sample.pdf", Function(out) Ui.Run("pdfinfo", out).Contains("Page rot:        90")),
            ("word2pdf", {Ui.Sample("word.docx")}, Nothing, "word.pdf", Function(out) Ui.PdfText(out).Contains("Page 1 of sample")),
            ("ppt2pdf", {Ui.Sample("slides.pptx")}, Nothing, "slides.pdf", Function(out) Ui.PdfText(out).Contains("Second file page 2")),
            ("excel2pdf", {Ui.Sample("sheet.xlsx")}, Nothing, "sheet.pdf", Function(out) Ui.PdfText(out).Contains("beta")),
            ("add-watermark", {sample}, New With {.text = "DRAFT"}, "sample.pdf", Function(out) Text.RegularExpressions.Regex.Replace(Ui.PdfText(out), "\s", "").Contains("DRAFT")),
            ("add-page-number", {sample}, Nothing, "sample.pdf", Function(out) pageNumbers(Ui.PdfText(out))),
            ("edit-pdf", {sample}, New With {.texts = {New With {.page = 2, .text = "Edited here", .x = 72, .y = 72}}}, "sample.pdf",
                Function(out) Ui.PdfText(out).Split(ChrW(12))(1).Contains("Edited here")),
            ("ocr", {sample}, Nothing, "sample.txt", Function(out) File.ReadAllText(out).Contains("Page 2 of sample")),
            ("extract-resources", {Ui.Sample("picture.pdf")}, Nothing, "picture-000.png", Nothing)}
        For Each c In cases
            ' Only unlock-pdf gets a password, the one that opens protected.pdf; every other task
            ' sends an empty one.
            Dim state = RunTask(c.Action, c.Inputs, c.Args, If(c.Action = "unlock-pdf", "secret", ""))
            Dim output = Path.Combine(QuabeDor.Config.OutputFolder, c.Output)
            Assert.True(state.Value(Of String)("state_desc") = "Success", c.Action & ": " & state.ToString())
            ' On failure the message lists what the task did write, which shows a wrong output
            ' name at a glance.
            Assert.True(File.Exists(output), c.Action & ": " & String.Join(", ", Directory.GetFiles(QuabeDor.Config.OutputFolder)))
            Assert.True(c.Check Is Nothing OrElse c.Check(output), c.Action)
        Next
    End Sub

    <Fact>
    Public Sub ATaskFailsForAnUnsupportedActionNoInputOrAnInvalidFile()
        Assert.Equal("Failure", RunTask("no-such-action", {Ui.Sample("sample.pdf")}).Value(Of String)("state_desc"))
        ' No input, a missing file and a wrong password all end in state -5, not just a failed
        ' description.
        Assert.Equal(-5, RunTask("pdf2text", {}).Value(Of Integer)("state"))
        Assert.Equal(-5, RunTask("pdf2text", {Path.Combine(Ui.Work, "missing.pdf")}).Value(Of Integer)("state"))
        Assert.Equal(-5, RunTask("pdf2text", {Ui.Sample("protected.pdf")}, password:="wrong").Value(Of Integer)("state"))
        ' OutputFolder is now the folder of the last RunTask call, the wrong-password task.
        Assert.Empty(Directory.GetFiles(QuabeDor.Config.OutputFolder))
    End Sub

    <Fact>
    Public Sub FilesChosenInTheDialogOrDroppedAreFoundByGetFileInfo()
        Dim locked = Ui.Sample("protected.pdf")
        ' Posting and then awaiting makes the drop handler finish on the window's thread before
        ' the file is looked up.
        Ui.Await(Ui.Post(Sub() Ui.Raise(Browser(), "OnDragDrop", Ui.FileDrop(locked))))
        Dim extra = Function(password As String) Ask("get-file-info", New With {.file_id = FileId(locked), password})("file")("extra_info")
        ' The file's check fills extra_info later, so the test waits for values before reading
        ' password_protected.
        Ui.WaitFor(Function() extra("").HasValues, 30)
        Assert.True(extra("").Value(Of Boolean)("password_protected"))
        ' Asking once with the right password is enough; later asks with an empty password then
        ' report the file as not protected.
        extra("secret")
        Ui.WaitFor(Function() extra("").HasValues AndAlso Not extra("").Value(Of Boolean)("password_protected"), 30)

        ' The same file dropped before and after it is chosen: the id's time window still finds the chosen one.
        Ui.Await(Ui.Post(Sub() Ui.Raise(Browser(), "OnDragDrop", Ui.FileDrop(Ui.Sample("second.pdf")))))
        Dim chosen As List(Of String) = Nothing
        ' Posted, because the dialog is modal; Ui.ChooseFiles answers it, and done completes when
        ' OnFileDialog has returned the choice.
        Dim done = Ui.Post(Sub() chosen = Browser().DialogHandler.OnFileDialog(New List(Of String) From {".pdf"}, True))
        Ui.ChooseFiles(Ui.Sample("second.pdf"))
        Ui.Await(done)
        Assert.Equal({Ui.Sample("second.pdf")}, chosen)
        Ui.Await(Ui.Post(Sub() Ui.Raise(Browser(), "OnDragDrop", Ui.FileDrop(Ui.Sample("second.pdf")))))
        Dim file = Ask("get-file-info", New With {.file_id = FileId(Ui.Sample("second.pdf"))})("file")
        Assert.Equal("Dialog", file.Value(Of String)("added_by_desc"))

        Assert.False(Ask("get-file-info", New With {.file_id = "not-an-id"})("file").HasValues)
        ' A well-formed id whose hash matches no added file finds nothing, like a malformed one.
        Assert.False(Ask("get-file-info", New With {.file_id = "1-0-99999999999999-0123"})("file").HasValues)
    End Sub

    <Fact>
    Public Sub PassportFeedbackUpdateAndFolderRequests()
        For Each action In {"passport-login", "passport-register", "passport-message", "passport-trial", "submit-feedback", "check-update"}
            ' Not waited on here, since each of these requests opens a Form that must be dismissed
            ' before its reply can arrive.
            Dim reply = Send(action, New With {.topmost = "0"})
            Dim shown = Ui.Dismiss("Form")
            Assert.Equal("response-" & action, reply().Value(Of String)("action"))
            If action = "passport-trial" Then Assert.Contains(Lang.GetComm("LimitsPdf1").Trim(), shown)
            If action = "submit-feedback" Then Assert.Contains("PDFConverter.log", shown)
        Next

        Dim home = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' With a folder and a description the dialog opens; accepting it returns the starting
        ' folder unchanged.
        Dim folder = Send("browser-folder", New With {.folder = home, .description = "Choose"})
        Dim dialog = Ui.Dialog("DialogForm")
        Ui.Do(Sub() dialog.AcceptButton.PerformClick())
        Assert.Equal(home, folder()("data").Value(Of String)("value"))
        folder = Send("browser-folder", New With {.folder = home})
        Ui.Dismiss("DialogForm")
        ' Dismissing the folder dialog gives a null value rather than an empty string.
        Assert.Equal(JTokenType.Null, folder()("data")("value").Type)
    End Sub

    <Fact>
    Public Sub TheTokenThatTheCloudServiceHandsOutIsKeptInTheIni()
        ' Cleared so the wait below sees only a token stored after this point.
        QuabeDor.Config.APIToken = ""
        ' A pdf2text task with no input is enough for a token to be stored; the test then checks
        ' it matches the ini's User Token entry.
        RunTask("pdf2text", {})
        Ui.WaitFor(Function() QuabeDor.Config.APIToken <> "", 30)
        Assert.Equal(QuabeDor.Config.APIToken, Utils.INI.GetINI("User", "Token", "", Zenvitor.CommUtilities.Config.AppConfigFile))
    End Sub
End Class

Option Explicit On

Imports CefSharp
Imports CefSharp.WinForms

Namespace QuabeDor
''' <summary>
''' Hosts a Chromium browser that fills a borderless form. Page script calls reach InvokeAppCallback
''' through the registered AppObject, and browser file dialogs and drops reach FileDialogCallback
''' and DragDropCallback. WndProc supplies edge resizing and window dragging. OnClosing stores the
''' window size and ends the process.
''' </summary>
Public Class frmMain
    Dim m_browser As ChromiumWebBrowser = Nothing
    Dim m_appobject As CEF.AppObject = Nothing

    Dim m_startup_window As frmStartup = Nothing

    ''' <summary>
    ''' Adds the &amp;H20000 bit on top of the base class style. CreateParams is read when the
    ''' window handle is created, so the bit is already in place the first time the form is shown.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H20000
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Cef.Initialize may run only once per process, and the IsInitialized guard makes repeat calls
    ''' do nothing. A failure is logged and not rethrown, so the constructor still goes on to create
    ''' the browser.
    ''' </summary>
    Private Shared Sub InitializeCefSettings()
        Try
            If Not CefSharp.Cef.IsInitialized Then
                Dim settings = New CefSharp.CefSettings()
                ' These switches go to Chromium before initialization: one enables media streams,
                ' and the other lets pages loaded from local files read other local files.
                settings.CefCommandLineArgs.Add("enable-media-stream", "1")
                settings.CefCommandLineArgs.Add("allow-file-access-from-files", "1")
                CefSharp.Cef.EnableHighDPISupport()
                CefSharp.Cef.Initialize(settings)
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reading Me.Handle creates the window handle if it does not exist yet. Because this runs from
    ''' the constructor, the handle is created early, which also applies CreateParams at that point.
    ''' </summary>
    Private Function GetCommWindowInfo() As Zenvitor.CommUtilities.CommWindowInfo
        Return New Zenvitor.CommUtilities.CommWindowInfo With {
            .Handle = Me.Handle,
            .Icon = Me.Icon
        }
    End Function

    ''' <summary>
    ''' Every field is read from Config when the method is called, so calling it again after a
    ''' language change picks up the new Config.AppLanguage. The OnLanguageChanged handler relies on
    ''' this.
    ''' </summary>
    Private Function GetCommAppInfo() As Zenvitor.CommUtilities.CommAppInfo
        Return New Zenvitor.CommUtilities.CommAppInfo() With {
                .AppID = Config.AppInfo.ID,
                .AppType = Config.AppType,
                .Version = Config.AppVersion,
                .Language = Config.AppLanguage,
                .ActivateType = Zenvitor.CommUtilities.enumAppActivateType.UsePassportAndOrder,
                .UpdateVIPStatusInside = True
        }
    End Function

    ''' <summary>
    ''' Order and Renew both point at the same store URL. Like GetCommAppInfo, the values are
    ''' re-read from Config on each call.
    ''' </summary>
    Private Function GetCommUrlInfo() As Zenvitor.CommUtilities.CommUrlInfo
        Return New Zenvitor.CommUtilities.CommUrlInfo() With {
                .Home = Config.AppInfo.ProductUrl,
                .Order = Config.AppInfo.StoreUrl,
                .Renew = Config.AppInfo.StoreUrl,
                .Forum = Config.AppInfo.ForumUrl,
                .FAQ = Config.AppInfo.FAQUrl,
                .Support = Config.AppInfo.SupportUrl
        }
    End Function

    ''' <summary>
    ''' DPI awareness is set and the scale is captured before any sizing. Everything from
    ''' CommInfo.Init onward sits in one Try, so a failure at any step is logged and every later
    ''' step is skipped, for example the browser never being added to Controls.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Zenvitor.CommUtilities.DpiHelper.SetDpiAware()
        ' OnClosing divides the window size by this factor, so the size is stored in units
        ' independent of DPI.
        Config.DpiScale = Zenvitor.CommUtilities.DpiHelper.DpiScaleFactorX
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' My.Computer.Screen is the primary screen, and its working area excludes the taskbar. A
        ' borderless form maximized to these bounds therefore leaves the taskbar visible.
        Me.MaximizedBounds = My.Computer.Screen.WorkingArea
        Me.Icon = My.Resources.icon
        Me.AllowDrop = True
        Me.BackColor = Color.FromArgb(239, 239, 239)
        ' The 1-pixel padding leaves a strip of the form itself uncovered around the docked
        ' browser, painted in BackColor. That strip is where the form, rather than the browser,
        ' receives the mouse messages handled in WndProc.
        Me.Padding = New Padding(1)
        Me.MinimumSize = Config.MinimumSize
        Dim windowSize = Config.WindowSize
        ' The stored size is applied only when it is not (0,0); otherwise the designer size stays.
        If windowSize <> Size.Empty Then
            Me.Size = windowSize
        End If

        Try
            ' CommInfo.Init receives the window, app and URL descriptions built by the three
            ' helpers above, before any handler that replaces them is registered.
            Zenvitor.CommUtilities.CommInfo.Init(GetCommWindowInfo(), GetCommAppInfo(), GetCommUrlInfo())
            AddHandler Config.OnLanguageChanged, Sub(lang As String)
                                                    Zenvitor.CommUtilities.Lang.CurrentLanguageName = lang

                                                    ' The language should be loaded before the AppInfo
                                                    Zenvitor.CommUtilities.CommInfo.AppInfo = GetCommAppInfo()
                                                    ' UrlInfo is rebuilt together with AppInfo so that
                                                    ' both reflect Config after the language switch.
                                                    Zenvitor.CommUtilities.CommInfo.UrlInfo = GetCommUrlInfo()
                                                End Sub

            InitializeCefSettings()
            ' The browser starts by navigating to Config.IndexFile.
            m_browser = New ChromiumWebBrowser(Config.IndexFile)
            ' AppObject receives the browser and InvokeAppCallback. Registering it as "AppObject"
            ' before the control joins the form lets page script reach it once the underlying
            ' browser is created.
            Dim appObject = New CEF.AppObject(m_browser, AddressOf Me.InvokeAppCallback)
            m_browser.RegisterJsObject("AppObject", appObject, True)
            AddHandler m_browser.IsBrowserInitializedChanged, Sub(ss, ee)
                                                              End Sub
            ' The dialog and drag handlers are given this form's callbacks, so file selection from
            ' the page goes to FileDialogCallback and drops go to DragDropCallback.
            m_browser.MenuHandler = New CEF.MenuHandler
            Dim dialogHandler = New CEF.DialogHandler(AddressOf FileDialogCallback)
            m_browser.DialogHandler = dialogHandler
            Dim dragdropHandler = New CEF.DragDropHandler(AddressOf DragDropCallback)
            m_browser.DragHandler = dragdropHandler
            m_browser.AllowDrop = True
            m_browser.Dock = DockStyle.Fill
            Me.Controls.Add(m_browser)

            ' Each time a token becomes available it overwrites Config.APIToken.
            AddHandler ZenvitorPDFUtils.Processors.CloudPDFConvert.OnApiTokenAvaliabled, Sub(token As String)
                                                                                               Config.APIToken = token
                                                                                           End Sub
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' The base handlers run first. The Try then hides the form, saves the size and disposes
    ''' CommInfo and the browser. Whatever happens there, the Finally runs End and terminates the
    ''' process, so the close proceeds even if a handler set e.Cancel.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        Try
            Me.Hide()
            ' Example: a 1500x900 window at scale 1.5 is stored as 1000x600. CInt rounds the
            ' quotient to the nearest integer.
            Config.WindowSize = New Size(CInt(Me.Width / Config.DpiScale), CInt(Me.Height / Config.DpiScale))
            Zenvitor.CommUtilities.CommInfo.Dispose()
            m_browser.CloseDevTools()
            m_browser.Dispose()
        Catch ex As Exception
        Finally
            End
        End Try
    End Sub


    ''' <summary>
    ''' These Win32 message codes and the MK_LBUTTON button flag are checked in WndProc.
    ''' </summary>
    Private Const WM_NCHITTEST As Integer = &H84
    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const MK_LBUTTON As Integer = &H1

    ''' <summary>
    ''' These hit-test results are returned for WM_NCHITTEST. They tell Windows which edge or corner
    ''' is under the cursor, so Windows runs its own resize loop.
    ''' </summary>
    Private Const HTLEFT As Integer = 10
    Private Const HTRIGHT As Integer = 11
    Private Const HTTOP As Integer = 12
    Private Const HTTOPLEFT As Integer = 13
    Private Const HTTOPRIGHT As Integer = 14
    Private Const HTBOTTOM As Integer = 15
    Private Const HTBOTTOMLEFT As Integer = 16
    Private Const HTBOTTOMRIGHT As Integer = 17

    ''' <summary>
    ''' Holds the cursor position relative to the form's top-left corner, captured on WM_LBUTTONDOWN
    ''' and applied on each WM_MOUSEMOVE while the left button is held.
    ''' </summary>
    Private OffSet As Point = Point.Empty

    ''' <summary>
    ''' Matched hit tests set m.Result and exit without calling the base. Every other message, and
    ''' any hit test away from the edges, falls through to MyBase.WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_NCHITTEST Then
            '  拖动窗体边缘实现窗体大小改变

            Dim vPoint As New Point((m.LParam.ToInt32() << 16) >> 16, m.LParam.ToInt32() >> 16)
            ' LParam carries screen X in the low 16 bits and Y in the high 16 bits. The shift pair
            ' sign-extends X, so X = -5 on a monitor left of the primary one stays -5. The point
            ' is then converted to client coordinates.
            vPoint = Me.PointToClient(vPoint)

            ' Each edge band is 4 pixels wide. The right and bottom tests compare against the
            ' window's Width and Height, which equal the client size while the form has no border.
            Dim vCaption As Boolean = vPoint.Y < Me.ClientRectangle.Y + 4
            Dim vLeft As Boolean = vPoint.X < Me.ClientRectangle.X + 4
            Dim vRight As Boolean = vPoint.X > Me.Width - 4
            Dim vBottom As Boolean = vPoint.Y > Me.Height - 4

            ' Corners are tested before single edges so that a corner wins. Example: on an 800x600
            ' form, client point (798, 2) sets both vCaption and vRight, which yields HTTOPRIGHT.
            If vCaption And vLeft Then
                m.Result = New IntPtr(HTTOPLEFT)
                Exit Sub
            End If
            If vCaption And vRight Then
                m.Result = New IntPtr(HTTOPRIGHT)
                Exit Sub
            End If
            If vBottom And vLeft Then
                m.Result = New IntPtr(HTBOTTOMLEFT)
                Exit Sub
            End If
            If vBottom And vRight Then
                m.Result = New IntPtr(HTBOTTOMRIGHT)
                Exit Sub
            End If
            If vLeft Then
                m.Result = New IntPtr(HTLEFT)
                Exit Sub
            End If
            If vCaption Then
                m.Result = New IntPtr(HTTOP)
                Exit Sub
            End If
            If vRight Then
                m.Result = New IntPtr(HTRIGHT)
                Exit Sub
            End If
            If vBottom Then
                m.Result = New IntPtr(HTBOTTOM)
                Exit Sub
            End If
        ElseIf m.Msg = WM_LBUTTONDOWN Then
            ' 实现窗体拖动 
            OffSet = New Point(Control.MousePosition.X - Me.Location.X, Control.MousePosition.Y - Me.Location.Y)
        ElseIf m.Msg = WM_MOUSEMOVE Then
            ' WParam must equal MK_LBUTTON exactly, so the form moves only while the left button
            ' alone is held. Example: with OffSet (100,20) and the cursor at (600,400), the form
            ' moves to (500,380).
            If (m.WParam.ToInt32() = MK_LBUTTON) Then
                Me.Location = New Point(Control.MousePosition.X - OffSet.X, Control.MousePosition.Y - OffSet.Y)
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Parses the JSON string into "action" and "data" and dispatches on action. It returns
    ''' {action: "response-&lt;action&gt;", data}, where data stays Nothing for unhandled actions.
    ''' UI work goes through Me.Invoke, which is synchronous, so responseData assigned inside a
    ''' lambda is set before the return. Any exception is logged and Nothing is returned.
    ''' </summary>
    Private Function InvokeAppCallback(ByVal sender As CEF.AppObject, e As String) As Object
        Try
            Dim responseData As Object = Nothing
            Dim jobj = Zenvitor.CommUtilities.Utils.ParseJson(e)
            Dim action As String = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(jobj, "action", "")
            Dim data As Object = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(jobj, "data")
            Select Case action
                ' BeginInvoke does not wait, so the response goes back at once with data Nothing.
                ' Nothing happens while the form is maximized.
                Case "move-window"
                    If Me.WindowState <> FormWindowState.Maximized Then
                        Me.BeginInvoke(
                            Sub()
                                Zenvitor.CommUtilities.Win32.ReleaseCapture()
                                Zenvitor.CommUtilities.Win32.SendMessage(Me.Handle, &HA1, 2, 0)
                            End Sub)
                    End If
                Case "close-window"
                    ' Closing runs OnClosing, whose Finally ends the process.
                    Me.Invoke(Sub() Me.Close())
                Case "maximize-window"
                    Me.Invoke(Sub()
                                  Me.WindowState = FormWindowState.Maximized
                                  ' status carries the enum's numeric value and value its name;
                                  ' for example, Maximized gives status 2 and value "Maximized".
                                  ' The other two window-state actions respond the same way.
                                  responseData = New With {.status = Me.WindowState, .value = Me.WindowState.ToString()}
                              End Sub)
                Case "normalize-window"
                    Me.Invoke(Sub()
                                  Me.WindowState = FormWindowState.Normal
                                  responseData = New With {.status = Me.WindowState, .value = Me.WindowState.ToString()}
                              End Sub)
                Case "minimize-window"
                    Me.Invoke(Sub()
                                  Me.WindowState = FormWindowState.Minimized
                                  responseData = New With {.status = Me.WindowState, .value = Me.WindowState.ToString()}
                              End Sub)
                Case "border-window"
                    Me.Invoke(Sub()
                                  m_browser.SuspendLayout()
                                  ' A border value of 1 gives a sizable frame and reapplies the
                                  ' icon; any other value removes the frame. The browser is then
                                  ' resized to the new ClientSize while its layout is suspended.
                                  If (Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "border", "")) = 1 Then
                                      Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                                      Me.Icon = My.Resources.icon
                                  Else
                                      Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                                  End If
                                  m_browser.Size = Me.ClientSize
                                  m_browser.ResumeLayout()
                              End Sub)
                Case "open-url"
                    ' An empty or missing url opens Config.OutputFolder instead.
                    Dim url = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "url", "")
                    If String.IsNullOrEmpty(url) Then
                        url = Config.OutputFolder
                    End If
                    Zenvitor.CommUtilities.Utils.OpenFile(url)
                Case "get-app-info"
                    ' Returns the current app and URL dictionaries together with the passport
                    ' state.
                    responseData = New With {
                            .appInfo = Zenvitor.CommUtilities.CommInfo.AppInfo.ToDictionary(),
                            .urlInfo = Zenvitor.CommUtilities.CommInfo.UrlInfo.ToDictionary(True),
                            .passportInfo = Zenvitor.CommUtilities.Passport.Passport.Instance.ToDictory2()
                        }
                Case "get-config"
                    Dim key = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "key", "")
                    ' The key is looked up in the "Main" section, with "" as the default when it
                    ' is absent.
                    responseData = New With {.key = key, .value = Config.GetAppConf(key, "", "Main")}
                Case "set-config"
                    Dim key = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "key", "")
                    Dim value = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "value", "")
                    ' status is whatever SetAppConf returns; key and value are echoed back.
                    Dim ret = Config.SetAppConf(key, value, "Main")
                    responseData = New With {.key = key, .value = value, .status = ret}
                Case "start-download"
                    ' The manager is registered under task_id before Start, so query-download and
                    ' stop-download can find it. The first response is its initial Query.
                    Dim taskId As String = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "task_id", "")
                    Dim mgr = New DownloadManager(data)
                    DownloadManager.AddTask(taskId, mgr)
                    mgr.Start()
                    responseData = mgr.Query()
                Case "query-download"
                    ' An unknown task_id leaves data as Nothing; stop-download behaves the same
                    ' way.
                    Dim mgr = DownloadManager.GetTask(Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "task_id", ""))
                    If mgr IsNot Nothing Then
                        responseData = mgr.Query()
                    End If
                Case "stop-download"
                    Dim mgr = DownloadManager.GetTask(Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "task_id", ""))
                    If mgr IsNot Nothing Then
                        mgr.Stop()
                        responseData = mgr.Query()
                    End If
                ' Follows the same register, start and query pattern as start-download, using
                ' TaskManager.
                Case "start-task"
                    Dim taskId As String = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "task_id", "")
                    Dim mgr = New TaskManager(data)
                    TaskManager.AddTask(taskId, mgr)
                    mgr.Start()
                    responseData = mgr.Query()
                Case "query-task"
                    Dim mgr = TaskManager.GetTask(Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "task_id", ""))
                    If mgr IsNot Nothing Then
                        responseData = mgr.Query()
                    End If
                Case "stop-task"
                    Dim mgr = TaskManager.GetTask(Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "task_id", ""))
                    If mgr IsNot Nothing Then
                        mgr.Stop()
                        responseData = mgr.Query()
                    End If
                ' The passport state is read right after DisplayPassportAccount returns.
                ' passport-register works the same way.
                Case "passport-login"
                    Me.Invoke(Sub()
                                  Zenvitor.CommUtilities.Passport.Passport.Instance.DisplayPassportAccount(Zenvitor.CommUtilities.enumPassportAccountInitWebPage.Login)
                                  responseData = Zenvitor.CommUtilities.Passport.Passport.Instance.ToDictory2()
                              End Sub)
                Case "passport-register"
                    Me.Invoke(Sub()
                                  Zenvitor.CommUtilities.Passport.Passport.Instance.DisplayPassportAccount(Zenvitor.CommUtilities.enumPassportAccountInitWebPage.Register)
                                  responseData = Zenvitor.CommUtilities.Passport.Passport.Instance.ToDictory2()
                              End Sub)
                ' Only shows the message and returns no data.
                Case "passport-message"
                    Me.Invoke(Sub()
                                  Zenvitor.CommUtilities.Passport.Passport.Instance.DisplayPassportMessage()
                              End Sub)
                Case "passport-trial"
                    Me.Invoke(Sub()
                                  Dim ontop = False
                                  ' Only the string "1" makes the reminder topmost; a missing key
                                  ' or any other value leaves it normal.
                                  If Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "topmost", "0") = "1" Then
                                      ontop = True
                                  End If
                                  Dim limits As New List(Of String)
                                  Dim benefits As New List(Of String)

                                  ' The reminder gets one limit and one benefit string from the
                                  ' language resources, each trimmed.
                                  limits.Add(Zenvitor.CommUtilities.Lang.GetComm("LimitsPdf1").Trim())
                                  benefits.Add(Zenvitor.CommUtilities.Lang.GetComm("Benefits4").Trim())

                                  Zenvitor.CommUtilities.Passport.Passport.Instance.DisplayPassportTrialReminder(limits, benefits, ontop)
                                  responseData = Zenvitor.CommUtilities.Passport.Passport.Instance.ToDictory2()
                              End Sub)
                Case "submit-feedback"
                    Me.Invoke(Sub()
                                  ' The feedback carries the passport user's email and both the
                                  ' application log and the CommUtilities log.
                                  Zenvitor.CommUtilities.Feedback.ContactEmail = Zenvitor.CommUtilities.Passport.Passport.Instance.UserEmail
                                  Zenvitor.CommUtilities.Feedback.AddLogFile(Config.LogFile, False)
                                  Zenvitor.CommUtilities.Feedback.AddLogFile(Zenvitor.CommUtilities.Config.CommUtilitiesLogFile, False)
                                  Zenvitor.CommUtilities.Feedback.SubmitFeedback()
                              End Sub)
                Case "check-update"
                    Me.Invoke(Sub()
                                  Zenvitor.CommUtilities.Updater.Check()
                              End Sub)
                ' The description and starting folder are optional. Cancelling returns value
                ' Nothing.
                Case "browser-folder"
                    Me.Invoke(Sub()
                                  Dim folder = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "folder", "")
                                  Dim description = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "description", "")
                                  Dim file_dialog = New System.Windows.Forms.FolderBrowserDialog
                                  If Not String.IsNullOrEmpty(description) Then
                                      file_dialog.Description = description
                                  End If

                                  If Not String.IsNullOrEmpty(folder) Then
                                      file_dialog.SelectedPath = folder
                                  End If
                                  If file_dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                      responseData = New With {.value = file_dialog.SelectedPath}
                                  Else
                                      responseData = New With {.value = Nothing}
                                  End If
                              End Sub)
                Case "get-file-info"
                    ' The password is passed with file_id to FileManager.Get. When no info comes
                    ' back, file is Nothing.
                    Dim file_id As String = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "file_id", "")
                    Dim password As String = Zenvitor.CommUtilities.Utils.GetJsonValueFromKey(data, "password", "")
                    Dim info = FileManager.Get(file_id, password)
                    Dim file As Object = Nothing
                    If Not info Is Nothing Then
                        file = info.ToDictionary()
                    End If

                    responseData = New With {
                            .file = file
                        }
                Case "set-window-size"
            End Select

            ' Example: action "get-config" produces {action: "response-get-config", data: {key,
            ' value}}.
            Return New With {.action = String.Format("response-{0}", action), .data = responseData}
        Catch ex As Exception
            Logger.Log.e(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the filter from acceptFilters and registers each chosen file with FileManager, tagged
    ''' Dialog, before returning the paths. Cancelling returns an empty list. On an exception the
    ''' list holds the files processed so far.
    ''' </summary>
    Public Function FileDialogCallback(ByVal acceptFilters As List(Of String), ByVal multiselect As Boolean) As List(Of String)
        Dim list = New List(Of String)
        Try
            Dim file_dialog = New System.Windows.Forms.OpenFileDialog
            file_dialog.Filter = FileManager.GetFilter(acceptFilters)
            file_dialog.Multiselect = multiselect
            If file_dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                For Each file As String In file_dialog.FileNames
                    FileManager.Add(file, FileManager.enumAddedBy.Dialog)
                    list.Add(file)
                Next
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Registers each dropped path that is an existing file, tagged DragDrop; directories fail
    ''' File.Exists and are skipped. The method returns False in every case.
    ''' </summary>
    Public Function DragDropCallback(ByVal dropFiles As IList(Of String)) As Boolean
        Try
            ' Here we only consider files.
            For Each file As String In dropFiles
                If IO.File.Exists(file) Then
                    FileManager.Add(file, FileManager.enumAddedBy.DragDrop)
                End If
            Next
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
        Return False
    End Function

End Class
End Namespace

' Main window of a PDF conversion tool with three tabs: convert from PDF, convert to PDF, and
' merge PDFs. Each tab has a drag-and-drop panel of ucConvertItem controls and a tip control that
' is shown while the panel is empty. Files come from a drop, the open-file dialog or an item's
' OnAddFiles event. They pass through DisplayAddingWindow into a modal frmProcessing that runs
' AddItems, which builds the items, asks for passwords and adds the items to the current panel
' through Invoke. The Convert button runs StartConvertAsync in the same kind of window; it sends
' each item to the processor chosen by the output-format extension, or merges all items in one
' call. m_convert_type is set from the selected tab by SwitchConvertType, and every panel, tip,
' filter and format lookup depends on it, so it must be current before those helpers run.
Imports System.ComponentModel
Imports Zenvitor.CommUtilities
Imports ZenvitorPDFUtils
Imports ZenvitorPDFUtils.Processors
Imports ZenvitorPDFUtils.Processors.BaseProcessor

Namespace PDFConverter
Public Class frmMain
    ''' <summary>
    ''' The modal processing window of the running operation; DisplayProcessingWindow replaces it on
    ''' each call and disposes it once the dialog closes.
    ''' </summary>
    Private frm_processing As frmProcessing = Nothing

    ''' <summary>
    ''' One tip control per tab; UpdateItemsCount puts the current tab's tip into its panel while
    ''' that panel has no items and takes it out otherwise.
    ''' </summary>
    Private uc_dragfile_frompdf As New ucDragFileTips()
    Private uc_dragfile_topdf As New ucDragFileTips()
    Private uc_dragfile_mergepdf As New ucDragFileTips()

    ''' <summary>
    ''' Holds the selected tab index cast to enumConvertType, so the tab order must match the enum
    ''' order FromPdf, ToPDF, MergePDF; it stays FromPdf until SwitchConvertType runs at the end of
    ''' OnLoad.
    ''' </summary>
    Private m_convert_type As enumConvertType = enumConvertType.FromPdf

    Public Sub New()
        InitializeComponent()

        ' Runs before OnLoad, where DpiHelper.Scaled and GetScaledSize are read for images and
        ' window size.
        DpiHelper.SetDpiAware()
    End Sub

    ''' <summary>
    ''' Wires the menu, panel and button handlers, loads languages, initialises CommInfo, and
    ''' applies fonts and size. It ends with SwitchConvertType and then UpdateLanguageText, so the
    ''' format list, tip and layout match the first tab.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        'start
        Zenvitor.CommUtilities.Unlimited.Unlimited.AuthorizeCheck(False, Nothing)

        'This line setting will make sure when doing some ui update in other thread, there will not exception thrown
        CheckForIllegalCrossThreadCalls = False

        Me.Icon = My.Resources.icon
        Me.AutoScaleMode = AutoScaleMode.Dpi
        'end

        Logger.Log.i(String.Format("{0}: OnLoad", My.Computer.Name.ToLower))

        ' All setup shares one Try, so an exception is logged and every step after the failing one
        ' is skipped, including later handler wiring.
        Try
            'menu
            AddHandler OpenFilesToolStripMenuItem.Click, AddressOf OpenFiles
            AddHandler ExitToolStripMenuItem.Click, Sub() Me.Close()
            ' The menu and the popup menu clear the tasks alike.
            Dim clear_task As EventHandler = Sub()
                                                 ' Items are collected before the panel is cleared
                                                 ' and disposed only afterwards; GetConvertItems
                                                 ' returns only ucConvertItem controls, so the tip
                                                 ' survives and the final UpdateItemsCount puts it
                                                 ' back because the count is now zero.
                                                 Dim items = GetConvertItems()
                                                 GetCurrentPanelContainer().Controls.Clear()
                                                 items.ForEach(Sub(item) item.Dispose())
                                                 UpdateItemsCount()
                                             End Sub
            AddHandler ClearTaskToolStripMenuItem.Click, clear_task
            AddHandler AddFilesPopupMenuItem.Click, AddressOf OpenFiles
            AddHandler ClearTaskPopupMenuItem.Click, clear_task
            AddHandler AboutToolStripMenuItem.Click, Sub()
                                                         Dim frm_about As New frmAbout(Me)
                                                         frm_about.ShowDialog()
                                                     End Sub
            AddHandler CheckForUpdatesToolStripMenuItem.Click, Sub() Updater.Check()
            AddHandler FeedbackToolStripMenuItem.Click, Sub()
                                                            Feedback.AddLogFile(Config.LogFile, False)
                                                            Feedback.AddLogFile(Zenvitor.CommUtilities.Config.CommUtilitiesLogFile, False)
                                                            Feedback.SubmitFeedback()
                                                        End Sub
            AddHandler TechnicialSupportToolStripMenuItem.Click, Sub() Utils.OpenFile(Config.AppInfo.SupportUrl)

            ' For every tab, drops go to DragFiles and add requests go to OpenFiles, while
            ' ControlAdded and ControlRemoved keep the jobs label and the Convert button in step
            ' with the panel contents.
            AddHandler uc_dragfile_frompdf.OnDragFiles, AddressOf DragFiles
            AddHandler uc_dragfile_frompdf.OnAddFiles, AddressOf OpenFiles
            AddHandler panelFromPdf.OnDragFiles, AddressOf DragFiles
            AddHandler panelFromPdf.ControlAdded, AddressOf UpdateItemsCount
            AddHandler panelFromPdf.ControlRemoved, AddressOf UpdateItemsCount

            AddHandler uc_dragfile_topdf.OnDragFiles, AddressOf DragFiles
            AddHandler uc_dragfile_topdf.OnAddFiles, AddressOf OpenFiles
            AddHandler panelToPdf.OnDragFiles, AddressOf DragFiles
            AddHandler panelToPdf.ControlAdded, AddressOf UpdateItemsCount
            AddHandler panelToPdf.ControlRemoved, AddressOf UpdateItemsCount

            AddHandler uc_dragfile_mergepdf.OnDragFiles, AddressOf DragFiles
            AddHandler uc_dragfile_mergepdf.OnAddFiles, AddressOf OpenFiles
            AddHandler panelMergePdf.OnDragFiles, AddressOf DragFiles
            AddHandler panelMergePdf.ControlAdded, AddressOf UpdateItemsCount
            AddHandler panelMergePdf.ControlRemoved, AddressOf UpdateItemsCount

            ' A panel and its tip always get the same extension list for their tab, so a drop is
            ' judged alike whether it lands on the tip or on the panel around it.
            panelFromPdf.AllowedDragFileExtensions = Config.GetAllowedDragFileExtensions(enumConvertType.FromPdf)
            uc_dragfile_frompdf.AllowedDragFileExtensions = Config.GetAllowedDragFileExtensions(enumConvertType.FromPdf)
            panelToPdf.AllowedDragFileExtensions = Config.GetAllowedDragFileExtensions(enumConvertType.ToPDF)
            uc_dragfile_topdf.AllowedDragFileExtensions = Config.GetAllowedDragFileExtensions(enumConvertType.ToPDF)
            panelMergePdf.AllowedDragFileExtensions = Config.GetAllowedDragFileExtensions(enumConvertType.MergePDF)
            uc_dragfile_mergepdf.AllowedDragFileExtensions = Config.GetAllowedDragFileExtensions(enumConvertType.MergePDF)
            'end

            AddHandler cmbOutputFormat.SelectedIndexChanged, Sub()
                                                                 ' SwitchConvertType sets this Tag marker while it
                                                                 ' rebuilds the list, so the stored format for a tab
                                                                 ' is written only on a user's choice and never by
                                                                 ' the refill itself.
                                                                 If cmbOutputFormat.Tag = "SUSPEND SELECTED INDEX EVENT" Then _
                                                                     Return

                                                                 ' The index is saved per convert type, so each tab
                                                                 ' keeps its own format choice across tab switches
                                                                 ' and sessions.
                                                                 Select Case m_convert_type
                                                                     Case enumConvertType.FromPdf
                                                                         Config.ConvertFormatFromPdf = cmbOutputFormat.SelectedIndex
                                                                     Case enumConvertType.ToPDF
                                                                         Config.ConvertFormatToPdf = cmbOutputFormat.SelectedIndex
                                                                     Case enumConvertType.MergePDF
                                                                         Config.ConvertFormatMergePdf = cmbOutputFormat.SelectedIndex
                                                                 End Select
                                                             End Sub
            AddHandler btnConvert.Click, Sub() StartConvert()
            AddHandler btnOpenFolder.Click, Sub() Utils.OpenFile(Config.ConvertOutputFolder)

            ' The current output folder is pre-selected only when it still exists; on Cancel
            ' neither Config nor txtOutput changes.
            AddHandler btnBrowse.Click, Sub()
                                            Dim folder_browser As New FolderBrowserDialog()
                                            folder_browser.Description = Lang.Get("SelectFolder", False, False)
                                            If Not String.IsNullOrEmpty(Config.ConvertOutputFolder) AndAlso
                                               IO.Directory.Exists(Config.ConvertOutputFolder) Then _
                                                folder_browser.SelectedPath = Config.ConvertOutputFolder
                                            If folder_browser.ShowDialog = Windows.Forms.DialogResult.OK Then
                                                Config.ConvertOutputFolder = folder_browser.SelectedPath
                                                txtOutput.Text = Config.ConvertOutputFolder
                                            End If
                                        End Sub

            AddHandler btnAccount.Click, Sub() Passport.Passport.Instance.DisplayPassportAccount()
            AddHandler btnMessage.Click, Sub() Passport.Passport.Instance.DisplayPassportMessage()
            ' m_convert_type is refreshed whenever the tab changes, by mouse or keyboard.
            AddHandler tabControl.SelectedIndexChanged, Sub() SwitchConvertType()

            ' When the launching host reports a language, it replaces the saved one before Lang is
            ' initialised from Config.AppLanguage.
            If Zenvitor.CommUtilities.Unlimited.Unlimited.LaunchedByUnlimited Then
                Config.AppLanguage = Zenvitor.CommUtilities.Unlimited.Unlimited.AuthorizedAppLanguage
            End If

            Lang.Init("", True, Nothing, "", Nothing)
            Lang.CurrentLanguageName = Config.AppLanguage
            For Each info In Lang.LangInfos
                ' Builds one checkable item per language; its Tag carries the LangInfo that
                ' LanguageMenuItem_Click reads, and the 2x image is used when DpiHelper reports
                ' scaling.
                Dim submenu = New ToolStripMenuItem(info.DisplayName,
                                            IIf(DpiHelper.Scaled, info.Image2x, info.Image),
                                            AddressOf LanguageMenuItem_Click)
                submenu.Tag = info
                submenu.ImageAlign = ContentAlignment.BottomCenter
                submenu.ImageScaling = ToolStripItemImageScaling.None
                submenu.Checked = (Config.AppLanguage = info.LanguageName)
                LanguageToolStripMenuItem.DropDownItems.Add(submenu)
            Next
            ' The language items are built and kept checked in step, but the parent menu stays
            ' hidden.
            LanguageToolStripMenuItem.Visible = False

            ' Whenever Config raises OnLanguageChanged, Lang switches to the new language and
            ' every text and layout position is recomputed.
            AddHandler Config.OnLanguageChanged, Sub()
                                                     Lang.CurrentLanguageName = Config.AppLanguage
                                                     UpdateLanguageText()
                                                 End Sub

            ' txtOutput is set only from Config.ConvertOutputFolder in this form, here and in the
            ' Browse handler, so both name the same folder.
            txtOutput.Text = Config.ConvertOutputFolder

            ' CommInfo gets window, app and URL info once; UpdateLanguageText later replaces the
            ' app and URL parts, because the app info contains the language.
            CommInfo.Init(GetCommWindowInfo(), GetCommAppInfo(), GetCommUrlInfo())
            'end

            'Font
            Me.Font = Fonts.Font12
            btnConvert.Font = Fonts.Font14
            mainMenu.Font = Fonts.Font12
            mainStatus.Font = Fonts.Font12
            popupMenu.Font = Fonts.Font12

            txtOutput.Font = Fonts.Font12
            'end

            'Size
            Dim scaled_size = DpiHelper.GetScaledSize(New Size(600, 700))
            ' The scaled 600x700 size is both the minimum and the starting size, so the window can
            ' grow but never shrink below it.
            MinimumSize = scaled_size
            Me.Size = scaled_size

            ' The account and message buttons appear only in the Pro version.
            btnAccount.Visible = Config.IsProVersion
            btnMessage.Visible = Config.IsProVersion

            ' SwitchConvertType must run before UpdateLanguageText so the format list, tip and
            ' item count match the selected tab when the layout is computed.
            SwitchConvertType()

            UpdateLanguageText()
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        ' Cleanup runs first, then the Finally block ends the process whether cleanup succeeded or
        ' not, so nothing after this method runs.
        MyBase.OnClosing(e)

        Try
            CommInfo.Dispose()
            Utils.DeleteDirectory(Config.AppTempDir)
        Catch ex As Exception
            Logger.Log.e(ex)
        Finally
            Process.GetCurrentProcess.Kill()
        End Try
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)

        ' Gives focus to the first tab's tip, which is the one shown because the form starts on
        ' the FromPdf tab.
        uc_dragfile_frompdf.Focus()

        ' Centring is done here, once the size set in OnLoad is final, inside the primary screen's
        ' working area.
        Me.Location = Utils.GetCenterLocationInRectangle(Me.Size, My.Computer.Screen.WorkingArea)

        Updater.CheckSilent()
    End Sub

    ''' <summary>
    ''' Shows frmProcessing modally with the given callback and blocks until it closes, then
    ''' disposes it. The callbacks below use Invoke for UI work and expect ThreadAbortException, so
    ''' they are written to run away from this form's thread.
    ''' </summary>
    Private Sub DisplayProcessingWindow(ByVal callback As ProcessCallbackDelegate)
        Try
            frm_processing = New frmProcessing()
            frm_processing.SetProcessCallback(callback)
            frm_processing.ShowDialog()
            frm_processing.Dispose()
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every localised text first and then lays out the form. Positions read lblOutput.Right
    ''' and lblOutputFormat.Right, which depend on those texts. The layout is built from the bottom
    ''' up: the Convert button, then the output row, then the format row, and the tab control fills
    ''' the rest.
    ''' </summary>
    Private Sub UpdateLanguageText()
        Try
            Text = Config.AppInfo.Name

            'Update info
            CommInfo.AppInfo = GetCommAppInfo()
            ' Both infos are rebuilt because GetCommAppInfo captures the current language.
            CommInfo.UrlInfo = GetCommUrlInfo()
            'end

            FileToolStripMenuItem.Text = Lang.Get("MenuFile", False, False)
            OpenFilesToolStripMenuItem.Text = Lang.Get("AddFiles", False, False) + "..."
            OpenDirectoryToolStripMenuItem.Text = Lang.Get("OpenFolder", False, False) + "..."
            ClearTaskToolStripMenuItem.Text = Lang.Get("ClearTask", False, False)
            ExitToolStripMenuItem.Text = Lang.Get("Exit", False, False)
            LanguageToolStripMenuItem.Text = Lang.Get("Language", False, False)
            HelpToolStripMenuItem.Text = Lang.Get("Help", False, False)
            TechnicialSupportToolStripMenuItem.Text = Lang.Get("Support", False, False)
            FeedbackToolStripMenuItem.Text = Lang.Get("Feedback", False, False) + "..."
            CheckForUpdatesToolStripMenuItem.Text = Lang.Get("CheckUpdate", False, False) + "..."
            AboutToolStripMenuItem.Text = Lang.Get("About", False, False) + "..."

            AddFilesPopupMenuItem.Text = Lang.Get("AddFiles", False, False) + "..."
            OpenFolderPopupMenuItem.Text = Lang.Get("OpenFolder", False, False) + "..."
            ClearTaskPopupMenuItem.Text = Lang.Get("ClearTask", False, False)

            lblOutputFormat.Text = Lang.Get("OutputFormat", False, False) + ":"

            lblOutput.Text = Lang.Get("OutputDir", False, False) + ":"
            btnOpenFolder.Text = Lang.Get("OpenFolder", False, False)

            btnConvert.Text = Lang.Get("StartConvert", False, False)

            tabpageConvertFromPdf.Text = Lang.Get("ConvertFromPdf", False, False)
            tabpageConvertToPdf.Text = Lang.Get("ConvertToPdf", False, False)
            tabpageMergePDF.Text = Lang.Get("MergePdf", False, False)

            ' The Convert button is anchored bottom-right, one window margin from the right edge
            ' and one margin above the status bar.
            btnConvert.Left = Me.ClientSize.Width - btnConvert.Width - Config.MarginWindow
            btnConvert.Top = mainStatus.Top - btnConvert.Height - Config.MarginWindow
            btnConvert.Height = DpiHelper.GetScaledValue(25, DpiHelper.ScaleXY.X)
            btnOpenFolder.Height = DpiHelper.GetScaledValue(25, DpiHelper.ScaleXY.X)
            btnBrowse.Height = DpiHelper.GetScaledValue(25, DpiHelper.ScaleXY.X)

            lblOutput.Left = Config.MarginWindow
            ' The output row is centred on the Convert button's height: with a button 30 high and
            ' a label 15 high, (30 - 15) / 2 = 7.5, which rounds to 8 when assigned to Integer.
            lblOutput.Top = btnConvert.Top + (btnConvert.Height - lblOutput.Height) / 2
            ' Open Folder sits six control margins left of Convert, and Browse sits one margin
            ' left of Open Folder.
            btnOpenFolder.Left = btnConvert.Left - btnOpenFolder.Width - Config.MarginControl * 6
            btnOpenFolder.Top = btnConvert.Top + (btnConvert.Height - btnOpenFolder.Height) / 2
            btnBrowse.Left = btnOpenFolder.Left - btnBrowse.Width - Config.MarginControl
            btnBrowse.Top = btnConvert.Top + (btnConvert.Height - btnBrowse.Height) / 2
            txtOutput.Left = lblOutput.Right + Config.MarginControl
            txtOutput.Top = btnConvert.Top + (btnConvert.Height - txtOutput.Height) / 2
            ' The text box stretches to fill the space between the label and the Browse button.
            txtOutput.Width = btnBrowse.Left - txtOutput.Left - Config.MarginControl

            ' The format row sits four control margins above the output row, and the combo box
            ' ends where Open Folder ends.
            lblOutputFormat.Top = lblOutput.Top - lblOutputFormat.Height - Config.MarginControl * 4
            lblOutputFormat.Left = lblOutput.Left
            cmbOutputFormat.Top = lblOutputFormat.Top - (cmbOutputFormat.Height - lblOutputFormat.Height) / 2
            cmbOutputFormat.Left = lblOutputFormat.Right + Config.MarginControl
            cmbOutputFormat.Width = btnOpenFolder.Right - cmbOutputFormat.Left

            tabControl.Top = mainMenu.Bottom + Config.MarginWindow
            tabControl.Left = Config.MarginWindow
            tabControl.Width = Me.ClientSize.Width - Config.MarginWindow * 2
            ' The tab control takes the full height from just under the menu to two window margins
            ' above the format row.
            tabControl.Height = lblOutputFormat.Top - tabControl.Top - Config.MarginWindow * 2

            uc_dragfile_frompdf.UpdateLanguageText()
            uc_dragfile_topdf.UpdateLanguageText()
            uc_dragfile_mergepdf.UpdateLanguageText()
            ' The jobs label is rebuilt here too, so a language change updates its caption along
            ' with the count.
            Dim items_count As Integer = GetConvertItems().Count
            lblItemsCount.Text = String.Format("{0}: {1}", Lang.Get("Jobs", False, False), items_count)

            btnAccount.Image = ResMgr.Table.ImageAccount
            btnAccount.ImageNormal = ResMgr.Table.ImageAccount
            btnAccount.ImageMouseHover = ResMgr.Table.ImageAccountMouseEnter
            btnAccount.ImageMouseDown = ResMgr.Table.ImageAccountMouseDown

            btnMessage.Image = ResMgr.Table.ImageMessage
            btnMessage.ImageNormal = ResMgr.Table.ImageMessage
            btnMessage.ImageMouseHover = ResMgr.Table.ImageMessageMouseEnter
            btnMessage.ImageMouseDown = ResMgr.Table.ImageMessageMouseDown

            ' The message button lines up with the tab control's right edge, the account button
            ' sits to its left, and both are centred vertically between the top of the client area
            ' and the top of the tab control.
            btnMessage.Left = tabControl.Right - btnMessage.Width
            btnAccount.Left = btnMessage.Left - btnAccount.Width - Config.MarginWindow * 2
            btnMessage.Top = (tabControl.Top - btnMessage.Height) / 2
            btnAccount.Top = btnMessage.Top
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    Private Function GetCommWindowInfo() As CommWindowInfo
        Return New CommWindowInfo With {.Handle = Me.Handle, .Icon = Me.Icon}
    End Function

    Private Function GetCommAppInfo() As CommAppInfo
        ' Reports Pro or Free activation from Config.IsProVersion, together with the current
        ' language and version.
        Dim comm_app_info As New CommAppInfo With {.AppID = Config.AppInfo.ID, .AppType = Config.AppType,
                                                   .Version = Config.AppVersion, .Language = Config.AppLanguage}
        comm_app_info.ActivateType = If(Config.IsProVersion, enumAppActivateType.Pro, enumAppActivateType.Free)
        Return comm_app_info
    End Function

    Private Function GetCommUrlInfo() As CommUrlInfo
        Return New CommUrlInfo With {.Home = Config.AppInfo.ProductUrl, .Order = Config.AppInfo.StoreUrl,
                                   .Renew = Config.AppInfo.StoreUrl, .Forum = Config.AppInfo.ForumUrl,
                                   .FAQ = Config.AppInfo.FAQUrl, .Support = Config.AppInfo.SupportUrl}
    End Function

    ''' <summary>
    ''' Reads the tab into m_convert_type, fetches that tab's stored format index, refills the
    ''' format list with the change event muted, and then refreshes the item count and tip. An
    ''' out-of-range stored index falls back to 0: with three formats, a stored 5 selects the first
    ''' entry.
    ''' </summary>
    Private Sub SwitchConvertType()
        m_convert_type = tabControl.SelectedIndex

        With cmbOutputFormat
            Dim selected_index As Integer = 0
            Select Case m_convert_type
                Case enumConvertType.FromPdf
                    selected_index = Config.ConvertFormatFromPdf
                Case enumConvertType.ToPDF
                    selected_index = Config.ConvertFormatToPdf
                Case enumConvertType.MergePDF
                    selected_index = Config.ConvertFormatMergePdf
            End Select

            .SuspendLayout()
            .Tag = "SUSPEND SELECTED INDEX EVENT"
            .Items.Clear()
            ' The list shows the display values of the format map; StartConvertAsync maps the
            ' selected text back to an extension with GetOutputFormatExtension.
            .Items.AddRange(Config.GetOutputFormats(m_convert_type).Values.ToArray())
            If selected_index >= 0 AndAlso selected_index < .Items.Count Then
                .SelectedIndex = selected_index
            Else
                .SelectedIndex = 0
            End If
            ' The marker is cleared afterwards, so later changes made by the user are saved again.
            .Tag = String.Empty
            .ResumeLayout()
        End With

        UpdateItemsCount()
    End Sub

    ''' <summary>
    ''' Returns Nothing for a value outside the three types; GetConvertItems then logs the failure
    ''' and returns an empty list.
    ''' </summary>
    Private Function GetCurrentPanelContainer() As ucDragablePanel
        Dim container As ucDragablePanel = Nothing
        Select Case m_convert_type
            Case enumConvertType.FromPdf
                container = panelFromPdf
            Case enumConvertType.ToPDF
                container = panelToPdf
            Case enumConvertType.MergePDF
                container = panelMergePdf
        End Select

        Return container
    End Function

    Private Function GetCurrentDragFileTip() As ucDragFileTips
        Dim container As ucDragFileTips = Nothing
        Select Case m_convert_type
            Case enumConvertType.FromPdf
                container = uc_dragfile_frompdf
            Case enumConvertType.ToPDF
                container = uc_dragfile_topdf
            Case enumConvertType.MergePDF
                container = uc_dragfile_mergepdf
        End Select

        Return container
    End Function

    ''' <summary>
    ''' Collects only controls whose exact type is ucConvertItem, which leaves out the tip and any
    ''' subclass; on failure it logs and returns what it has so far.
    ''' </summary>
    Private Function GetConvertItems() As List(Of ucConvertItem)
        Dim items As New List(Of ucConvertItem)
        Try
            Dim container = GetCurrentPanelContainer()
            For Each child In container.Controls
                If child.GetType Is GetType(ucConvertItem) Then _
                    items.Add(child)
            Next
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try

        Return items
    End Function

    ''' <summary>
    ''' The signature fits ControlEventHandler, so this serves as a panel handler and as a plain
    ''' call. It returns early when the tip itself is added or removed, because it adds and removes
    ''' the tip, and handling those events here would re-enter it.
    ''' </summary>
    Private Sub UpdateItemsCount(Optional ByVal sender As Object = Nothing, Optional ByVal e As ControlEventArgs = Nothing)
        Try
            If Not e Is Nothing AndAlso e.Control.GetType() Is GetType(ucDragFileTips) Then _
                Return

            Dim items_count As Integer = GetConvertItems().Count
            lblItemsCount.Text = String.Format("{0}: {1}", Lang.Get("Jobs", False, False), items_count)
            ' Convert is enabled only when the current tab has at least one item, which is also
            ' the only state in which the tip is out of the panel.
            btnConvert.Enabled = items_count > 0

            If items_count = 0 Then
                ' Re-centres the tip after adding it so it sits in the middle of the empty panel.
                GetCurrentPanelContainer.Controls.Add(GetCurrentDragFileTip)
                GetCurrentDragFileTip.ReCenter()
            Else
                GetCurrentPanelContainer.Controls.Remove(GetCurrentDragFileTip)
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' e holds the dropped file paths, which go straight into the adding window.
    ''' </summary>
    Private Sub DragFiles(ByVal sender As Object, e As List(Of String))
        Try
            DisplayAddingWindow(e.ToArray)
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The filter follows the current tab and several files may be chosen; on Cancel nothing is
    ''' added. Items also call this through their OnAddFiles event.
    ''' </summary>
    Private Sub OpenFiles(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim file_dialog As New OpenFileDialog()

            file_dialog.Filter = Config.GetOpenFileDialogFilter(m_convert_type)
            file_dialog.Multiselect = True

            If file_dialog.ShowDialog = DialogResult.OK Then
                DisplayAddingWindow(file_dialog.FileNames)
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The closure captures files; the callback sets the window caption and then runs AddItems
    ''' inside the processing window.
    ''' </summary>
    Private Sub DisplayAddingWindow(ByVal files As String())
        DisplayProcessingWindow(Sub(sender As frmProcessing, e As EventArgs)
                                    sender.Text = Lang.Get("Adding", False, False) + "..."
                                    sender.Description = Lang.Get("Adding", False, False) + "..."

                                    AddItems(sender, files)
                                End Sub)
    End Sub

    ''' <summary>
    ''' Builds every item first and then adds them all in one Invoke with layout suspended; each
    ''' added control still raises ControlAdded, which updates the count and removes the tip. A file
    ''' is skipped when its password prompt is cancelled.
    ''' </summary>
    Private Sub AddItems(ByVal sender As frmProcessing, ByVal files As String())
        Try
            Dim new_items As New List(Of ucConvertItem)

            Dim i As Integer = 1
            For Each f As String In files
                sender.Description = String.Format("{0}: {1}/{2}, {3}", Lang.Get("Adding", False, False), i, files.Count(), f)

                ' Files are first probed with an empty password; only files reported as protected
                ' go to AskPassword, whose FileInfo replaces the probe result.
                Dim info As FileInfo = FileInfo.GetInfo(f, "")
                If info.PasswordProtectd Then
                    Dim pass_info As PasswordConfirmInfo = AskPassword(sender, info)
                    If pass_info.Cancelled Then _
                        Continue For

                    info = pass_info.FileInfo
                End If

                Dim item = New ucConvertItem(info, GetCurrentPanelContainer)
                AddHandler item.OnAddFiles, AddressOf OpenFiles

                new_items.Add(item)
                i += 1
            Next

            ' The panel belongs to this form's thread, so the batch add goes through this form's
            ' Invoke.
            Invoke(Sub()
                       With GetCurrentPanelContainer()
                           .SuspendLayout()
                           GetCurrentPanelContainer.Controls.AddRange(new_items.ToArray)
                           .ResumeLayout()
                       End With
                   End Sub)
        Catch ex As Exception
            ' ThreadAbortException is passed over without logging; any other exception is logged,
            ' and items built before it are never added.
            If Not ex.GetType Is GetType(System.Threading.ThreadAbortException) Then
                Logger.Log.e(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows frmPassword on the processing window's thread through sender.Invoke and blocks until
    ''' the user answers. pass_info is captured by the closure, so the result is filled in by the
    ''' time Invoke returns.
    ''' </summary>
    Private Function AskPassword(ByVal sender As frmProcessing, ByVal info As FileInfo) As PasswordConfirmInfo
        Dim pass_info As New PasswordConfirmInfo()

        Dim ask_pass = Sub()
                           Dim frm_password As New frmPassword(sender)
                           frm_password.FileName = info.InputFile.FileName
                           frm_password.ParentContainer = Me

                           While True
                               If frm_password.ShowDialog = Windows.Forms.DialogResult.OK Then
                                   pass_info.Password = frm_password.Password
                                   pass_info.Cancelled = False

                                   ' Re-opens the file with the typed password; if it still
                                   ' reports protected, the password was wrong and the same dialog
                                   ' is shown again.
                                   Dim file_info As FileInfo = FileInfo.GetInfo(info.InputFile.FileName, pass_info.Password)
                                   If file_info.PasswordProtectd Then
                                       Continue While
                                   End If

                                   pass_info.FileInfo = file_info
                               Else
                                   pass_info.Cancelled = True
                               End If

                               ' Reached after an accepted password or a cancel; only a wrong
                               ' password loops back, through Continue While.
                               Exit While
                           End While
                       End Sub
        sender.Invoke(ask_pass)

        Return pass_info
    End Function

    ''' <summary>
    ''' For an expired Pro licence, the trial reminder is shown first and conversion then goes
    ''' ahead, with pages limited inside StartConvertAsync.
    ''' </summary>
    Private Sub StartConvert()
        Try
            If Config.IsProVersion AndAlso Passport.Passport.Instance.IsExpired Then
                Dim _limits As New List(Of String)
                Dim _benefits As New List(Of String)
                _limits.Add(Lang.Get("LimitsPdf1", False, False).Trim)
                _benefits.Add(Lang.Get("Benefits3", False, False).Trim)
                Passport.Passport.Instance.DisplayPassportTrialReminder(_limits, _benefits, False)
            End If
            DisplayProcessingWindow(AddressOf StartConvertAsync)
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts all items of the current tab inside the processing window and then reports how many
    ''' succeeded.
    ''' </summary>
    Private Sub StartConvertAsync(ByVal sender As frmProcessing, ByVal e As EventArgs)
        Dim converted_count As Integer = 0
        Dim success_count As Integer = 0
        Dim item As ucConvertItem = Nothing
        Dim files As String = String.Empty
        Dim limited_pages As Integer = 0

        sender.Text = Lang.Get("Converting", False, False)
        ' Cast throws if any non-item control is in the panel; this holds because the button is
        ' enabled only when items exist, and the tip is removed then.
        Dim items = GetCurrentPanelContainer.Controls.Cast(Of ucConvertItem)().ToList()
        ' Items are processed in the reverse of their order in the panel's Controls collection.
        items.Reverse()

        ' Every item is reset to Wait before work starts, so the Catch below can tell items that
        ' were never reached.
        For Each it In items
            it.Status = enumConvertedStatus.Wait
            it.Selected = False
        Next

        Try
            ' For an expired Pro licence, every processor gets the page range "1-5", and the merge
            ' also gets a page limit of 5; otherwise the range is empty and the limit is 0.
            If Config.IsProVersion AndAlso Passport.Passport.Instance.IsExpired Then
                files = "1-5"
                limited_pages = 5
            End If
            ' A merge sends all items in one call with no progress callback, so the items are
            ' marked Success or Failed together and success_count becomes the number of inputs.
            If m_convert_type = enumConvertType.MergePDF Then
                Dim input_files As New List(Of InputFileInfo)
                For Each it In items
                    input_files.Add(it.FileInfo.InputFile)
                Next

                Dim options As New MergePDF.Options()
                options.InputFiles = input_files.ToArray()
                options.OutputDir = txtOutput.Text()
                options.PageRange = files
                options.LimitedPagesCount = limited_pages

                sender.Description = Lang.Get("Converting", False, False)
                Dim result = MergePDF.Instance.Convert(options, Nothing)
                If result.State = EnumState.Success Then
                    For Each it In items
                        it.Status = enumConvertedStatus.Success
                    Next
                    success_count = input_files.Count()
                Else
                    For Each it In items
                        it.Status = enumConvertedStatus.Failed
                    Next
                End If
            Else
                ' The bar runs from 0 to the item count, and Progress shows files finished before
                ' the current one: with 3 files it shows 0, 1 and then 2.
                sender.SetProgressBarRange(0, items.Count)
                For Each it In items
                    converted_count += 1
                    item = it

                    it.Status = enumConvertedStatus.Converting

                    ' The per-item Try has an empty Catch, so an exception while updating one item
                    ' does not stop the loop over the rest.
                    Try
                        sender.Progress = converted_count - 1
                        sender.Description = String.Format("{0}: {1}/{2}, {3}", Lang.Get("Converting", False, False), converted_count,
                                                          items.Count, it.FileName)

                        Dim convert_result As New ProcessResult()
                        ' The extension comes from the combo box text, so one chosen format
                        ' applies to every item in the run.
                        Dim extension As String = Config.GetOutputFormatExtension(cmbOutputFormat.Text)
                        Try
                            Select Case extension
                                Case "pdf"
                                    ' "pdf" output is handled only on the ToPDF tab; Exit Try
                                    ' leaves convert_result as the new ProcessResult created
                                    ' above.
                                    If m_convert_type <> enumConvertType.ToPDF Then _
                                        Exit Try

                                    ' The source type picks the processor; a file type other than
                                    ' Word, PPT or Excel leaves convert_result untouched.
                                    Select Case it.FileInfo.FileType
                                        Case EnumFileType.Word
                                            Dim options As New WordToPdf.Options
                                            options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                            options.OutputDir = txtOutput.Text()
                                            options.PageRange = files

                                            convert_result = WordToPdf.Instance.Convert(options, AddressOf it.OnProgress)
                                        Case EnumFileType.PPT
                                            Dim options As New PPTToPDF.Options
                                            options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                            options.OutputDir = txtOutput.Text()
                                            options.PageRange = files

                                            convert_result = PPTToPDF.Instance.Convert(options, AddressOf it.OnProgress)
                                        Case EnumFileType.Excel
                                            Dim options As New ExcelToPDF.Options
                                            options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                            options.OutputDir = txtOutput.Text()
                                            options.PageRange = files

                                            convert_result = ExcelToPDF.Instance.Convert(options, AddressOf it.OnProgress)
                                    End Select

                                ' doc and docx share one processor: OutputType is set only for
                                ' doc, and docx keeps the default of Options.
                                Case "doc", "docx"
                                    Dim options As New PdfToWord.Options
                                    options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                    options.OutputDir = txtOutput.Text()
                                    options.PageRange = files

                                    If extension = "doc" Then _
                                        options.OutputType = PdfToWord.OutputType.Doc

                                    convert_result = PdfToWord.Instance.Convert(options, AddressOf it.OnProgress)
                                Case "ppt", "pptx"
                                    Dim options As New PdfToPPT.Options
                                    options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                    options.OutputDir = txtOutput.Text()
                                    options.PageRange = files

                                    convert_result = PdfToPPT.Instance.Convert(options, AddressOf it.OnProgress)
                                ' As with Word, xls sets OutputType explicitly, and xlsx keeps the
                                ' default of Options.
                                Case "xls", "xlsx"
                                    Dim options As New PdfToExcel.Options
                                    options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                    options.OutputDir = txtOutput.Text()
                                    options.PageRange = files

                                    If extension = "xls" Then _
                                        options.OutputType = PdfToExcel.OutputType.XLS

                                    convert_result = PdfToExcel.Instance.Convert(options, AddressOf it.OnProgress)
                                Case "html"
                                    Dim options As New PdfToHtml.Options
                                    options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                    options.OutputDir = txtOutput.Text()
                                    options.PageRange = files

                                    convert_result = PdfToHtml.Instance.Convert(options, AddressOf it.OnProgress)
                                Case "txt"
                                    Dim options As New PdfToText.Options
                                    options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                    options.OutputDir = txtOutput.Text()
                                    options.PageRange = files

                                    convert_result = PdfToText.Instance.Convert(options, AddressOf it.OnProgress)
                                Case "jpg", "png"
                                    Dim options As New PdfToImage.Options
                                    options.InputFiles = New InputFileInfo() {it.FileInfo.InputFile}
                                    ' Images go into a subfolder named after the input file: an
                                    ' input report.pdf with output folder C:\out writes to
                                    ' C:\out\report.
                                    options.OutputDir = IO.Path.Combine(txtOutput.Text(),
                                                                        IO.Path.GetFileNameWithoutExtension(
                                                                            it.FileInfo.InputFile.FileName))
                                    options.PageRange = files

                                    If extension = "jpg" Then
                                        options.OutputType = PdfToImage.OutputType.JPG
                                    Else
                                        options.OutputType = PdfToImage.OutputType.PNG
                                    End If

                                    convert_result = PdfToImage.Instance.Convert(options, AddressOf it.OnProgress)
                            End Select
                        Catch ex As Exception
                            ' A processor exception is stored on the item's FileInfo; the item's
                            ' status is then decided by convert_result.State, as it would be
                            ' without the exception.
                            it.FileInfo.Exception = ex
                        End Try

                        If convert_result.State = EnumState.Success Then
                            it.Status = enumConvertedStatus.Success
                            success_count += 1
                        Else
                            it.Status = enumConvertedStatus.Failed
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If

            ' The summary runs through Invoke: it hides the processing window, shows the success
            ' count with a merge-specific text, and opens the output folder only if at least one
            ' item succeeded.
            Invoke(Sub()
                       sender.Hidden()

                       Dim message = String.Format(Lang.Get("FinishedTips", False, False), success_count)
                       If m_convert_type = enumConvertType.MergePDF Then
                           message = String.Format(Lang.Get("MergeFinishedTips", False, False), success_count)
                       End If
                       MsgBox(message, MsgBoxStyle.Information, Config.AppInfo.Name)

                       If success_count > 0 Then _
                           Utils.OpenFile(Config.ConvertOutputFolder)
                   End Sub)
        Catch ex As Exception
            ' On an outer exception, the item being converted is marked Failed and items still in
            ' Wait return to None so they no longer appear queued; ThreadAbortException is not
            ' logged.
            If item IsNot Nothing Then _
                item.Status = enumConvertedStatus.Failed
            For Each child In items
                If child.Status = enumConvertedStatus.Wait Then _
                    child.Status = enumConvertedStatus.None
            Next

            If Not ex.GetType Is GetType(System.Threading.ThreadAbortException) Then
                Logger.Log.e(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like a radio group: the clicked language is checked and all others are cleared.
    ''' Setting Config.AppLanguage leaves the text refresh to the OnLanguageChanged handler wired in
    ''' OnLoad.
    ''' </summary>
    Private Sub LanguageMenuItem_Click(sender As ToolStripMenuItem, e As EventArgs)
        sender.Checked = True

        Config.AppLanguage = DirectCast(sender.Tag, LangInfo).LanguageName
        For Each item As ToolStripMenuItem In LanguageToolStripMenuItem.DropDownItems
            If Not item Is sender Then _
                item.Checked = False
        Next
    End Sub
End Class
End Namespace

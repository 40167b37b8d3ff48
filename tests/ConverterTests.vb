Imports PDFConverter
Imports Zenvitor.CommUtilities

''' <summary>
''' The jobs of the classic window, PDFConverter.frmMain, driven through its own menus, buttons and
''' drops. The sign-in stand-in answers expired, so every conversion first shows the trial reminder.
''' </summary>
Public Class ConverterTests
    ''' <summary>
    ''' Shared, so each constructor call makes a new output folder, converted1, converted2, ..., for
    ''' the whole run.
    ''' </summary>
    Private Shared m_runs As Integer = 0
    Private ReadOnly f As PDFConverter.frmMain = Ui.Converter
    Private ReadOnly Output As String

    Public Sub New()
        ' Each test starts on the first tab with every list cleared and an output folder of its own.
        For Each index In {2, 1, 0}
            SwitchTo(index)
            Ui.Do(Sub() f.ClearTaskToolStripMenuItem.PerformClick())
        Next
        m_runs += 1
        Output = Path.Combine(Ui.Work, "converted" & m_runs)
        ' Config and text box both get the folder, so whichever the window reads, conversions land
        ' in Output.
        PDFConverter.Config.ConvertOutputFolder = Output
        Ui.Do(Sub() f.txtOutput.Text = Output)
        Ui.Opened(0)
    End Sub

    Private Sub SwitchTo(tab As Integer)
        Ui.Do(Sub()
                  f.tabControl.SelectedIndex = tab
                  ' OnClick is raised as well as setting SelectedIndex, as a user's click on the
                  ' tab would do both.
                  Ui.Raise(f.tabControl, "OnClick", EventArgs.Empty)
              End Sub)
    End Sub

    Private Function Panel() As ucDragablePanel
        ' Panels by tab index: 0 from PDF, 1 to PDF, 2 merge; any other index throws.
        Return Ui.Get(Function() {f.panelFromPdf, f.panelToPdf, f.panelMergePdf}(f.tabControl.SelectedIndex))
    End Function

    ''' <summary>
    ''' The rows of the current tab as they are shown, top first.
    ''' </summary>
    Private Function Rows() As List(Of ucConvertItem)
        ' The panel's Controls hold the rows in reverse of their shown order, so Reverse puts the
        ' top row first.
        Return Ui.Get(Function() Panel().Controls.OfType(Of ucConvertItem)().Reverse().ToList())
    End Function

    Private Function Names() As String()
        Return Rows().Select(Function(r) Path.GetFileName(r.FileName)).ToArray()
    End Function

    Private Function Jobs() As String
        ' The label reads like "Jobs: 3".
        Return Ui.Get(Function() f.lblItemsCount.Text)
    End Function

    Private Sub DropOnPanel(ParamArray files As String())
        ' The panel is taken before posting, so the drop goes to the tab that is current now.
        Dim target = Panel()
        Ui.Await(Ui.Post(Sub() Ui.Raise(target, "OnDragDrop", Ui.FileDrop(files))))
    End Sub

    ''' <summary>
    ''' Clicks Convert, closes the trial reminder and gives back the finish message.
    ''' </summary>
    Private Function Convert() As String
        Dim done = Ui.Post(Sub() f.btnConvert.PerformClick())
        ' The trial reminder appears before the finish message, so the two dismissals must come in
        ' this order.
        Ui.Dismiss("Form")
        Dim message = Ui.Dismiss("MessageBoxForm")
        ' Await waits until the click handler has returned, so rows and output files are final
        ' when the test reads them.
        Ui.Await(done)
        Return message
    End Function

    <Fact>
    Public Sub StartShowsTheTabsTheFormatsTheFolderAndNoJobs()
        Assert.Equal({"Convert from PDF", "Convert to PDF", "Merge PDF"},
                     Ui.Get(Function() f.tabControl.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray()))
        ' The combo lists the from-PDF formats' display names in the config's order.
        Assert.Equal(PDFConverter.Config.GetOutputFormats(enumConvertType.FromPdf).Values.ToArray(),
                     Ui.Get(Function() f.cmbOutputFormat.Items.Cast(Of String)().ToArray()))
        Assert.Equal(Output, Ui.Get(Function() f.txtOutput.Text))
        Assert.Equal("Jobs: 0", Jobs())
        ' An empty tab shows the drag tip, and Convert stays off until a job is added.
        Assert.True(Ui.Get(Function() f.panelFromPdf.Controls.OfType(Of ucDragFileTips)().Any()))
        Assert.False(Ui.Get(Function() f.btnConvert.Enabled))
    End Sub

    <Fact>
    Public Sub AddFilesByTheDragTipButtonTheFileMenuAndARowsMenu()
        Dim done = Ui.Post(Sub() Panel().Controls.OfType(Of ucDragFileTips)().First().btnAddFiles.PerformClick())
        Ui.ChooseFiles(Ui.Sample("sample.pdf"))
        Ui.Await(done)
        Assert.Equal({"sample.pdf"}, Names())

        done = Ui.Post(Sub() f.OpenFilesToolStripMenuItem.PerformClick())
        Ui.ChooseFiles(Ui.Sample("second.pdf"), Ui.Sample("picture.pdf"))
        Ui.Await(done)
        ' Two files chosen in the File menu dialog join the first, giving three rows.
        Assert.Equal(3, Rows().Count)

        ' The row's menu, shown as a right-click shows it, stands by the pointer.
        Dim row = Rows()(0)
        Dim menu = Ui.Get(Function()
                              row.ContextMenuStrip.Show(row, New Point(5, 5))
                              Return row.ContextMenuStrip
                          End Function)
        ' The menu opened at (5,5) inside the row must stand at that point on the screen.
        Assert.Equal(Ui.Get(Function() row.PointToScreen(New Point(5, 5))), Ui.Get(Function() menu.Bounds.Location))
        done = Ui.Post(Sub() menu.Items(0).PerformClick())
        Ui.ChooseFiles(Ui.Sample("protected.pdf"))
        ' Dismissing the password dialog leaves the protected file out, so the count stays at
        ' three.
        Ui.Dismiss("frmPassword")
        Ui.Await(done)
        Assert.Equal("Jobs: 3", Jobs())
        Assert.True(Ui.Get(Function() f.btnConvert.Enabled))
    End Sub

    <Fact>
    Public Sub DropsAddOnlyTheTabsExtensions()
        Dim tip = Ui.Get(Function() Panel().Controls.OfType(Of ucDragFileTips)().First())
        ' Dropped on the tip's title, only the PDF of the two files is added.
        Ui.Await(Ui.Post(Sub() Ui.Raise(tip.lblTitle, "OnDragDrop", Ui.FileDrop(Ui.Sample("word.docx"), Ui.Sample("sample.pdf")))))
        DropOnPanel(Ui.Sample("slides.pptx"), Ui.Sample("second.pdf"))
        Assert.Equal(2, Rows().Count)
        Assert.All(Names(), Sub(name) Assert.EndsWith(".pdf", name))

        SwitchTo(1)
        DropOnPanel(Ui.Sample("word.docx"), Ui.Sample("sample.pdf"), Ui.Sample("image.png"))
        ' Of a Word file, a PDF and an image dropped on the to-PDF tab, only the Word file is
        ' added.
        Assert.Equal({"word.docx"}, Names())
    End Sub

    <Fact>
    Public Sub APasswordIsAskedAgainUntilItOpensTheFileAndCancelLeavesItOut()
        Dim target = Panel()
        Dim done = Ui.Post(Sub() Ui.Raise(target, "OnDragDrop", Ui.FileDrop(Ui.Sample("protected.pdf"))))
        ' The wrong password brings the dialog back; the right one closes it and adds the file.
        For Each password In {"wrong", "secret"}
            Dim dialog = CType(Ui.Dialog("frmPassword"), frmPassword)
            Ui.Do(Sub()
                      dialog.Controls.OfType(Of TextBox)().First().Text = password
                      dialog.AcceptButton.PerformClick()
                  End Sub)
        Next
        Ui.Await(done)
        Assert.Equal({"protected.pdf"}, Names())
        ' The row keeps the password that opened the file.
        Assert.Equal("secret", Rows()(0).FileInfo.InputFile.Password)

        done = Ui.Post(Sub() Ui.Raise(target, "OnDragDrop", Ui.FileDrop(Ui.Sample("protected.pdf"))))
        Ui.Dismiss("frmPassword")
        Ui.Await(done)
        ' Dropped again and then cancelled, the file is not added a second time.
        Assert.Equal(1, Rows().Count)
    End Sub

    <Fact>
    Public Sub ClearTaskRemovesTheRowsFromTheMenuAndThePopupMenu()
        ' Both clear items are tried, each after a fresh drop.
        For Each clear In {f.ClearTaskToolStripMenuItem, f.ClearTaskPopupMenuItem}
            DropOnPanel(Ui.Sample("sample.pdf"))
            Assert.Equal("Jobs: 1", Jobs())
            Ui.Do(Sub() clear.PerformClick())
            Assert.Empty(Rows())
            Assert.Equal("Jobs: 0", Jobs())
            ' With the rows gone, the drag tip shows again.
            Assert.True(Ui.Get(Function() Panel().Controls.OfType(Of ucDragFileTips)().Any()))
        Next
    End Sub

    <Fact>
    Public Sub EachTabHasItsFormatsAndKeepsItsChoice()
        Ui.Do(Sub() f.cmbOutputFormat.SelectedIndex = 3)
        ' Ctrl+Tab, the keyboard's way to the next tab.
        Ui.Do(Sub() Ui.Raise(f.tabControl, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Tab)))
        Assert.Equal(1, Ui.Get(Function() f.tabControl.SelectedIndex))
        ' The to-PDF tab offers one format, PDF.
        Assert.Equal({"PDF Document (*.pdf)"}, Ui.Get(Function() f.cmbOutputFormat.Items.Cast(Of String)().ToArray()))
        SwitchTo(2)
        Ui.Do(Sub() f.cmbOutputFormat.SelectedIndex = 0)
        SwitchTo(0)
        ' The merge tab's choice of 0 leaves the first tab's 3 in place.
        Assert.Equal(3, Ui.Get(Function() f.cmbOutputFormat.SelectedIndex))
        ' The choice is saved in the ini under ConvertFormatFromPdf.
        Assert.Equal("3", Utils.INI.GetINI("Main", "ConvertFormatFromPdf", "", Zenvitor.CommUtilities.Config.AppConfigFile))
        ' Set back to 0 because the ini keeps the choice for later tests.
        Ui.Do(Sub() f.cmbOutputFormat.SelectedIndex = 0)
    End Sub

    <Fact>
    Public Sub TheOutputFolderIsChosenSavedAndOpened()
        ' Mono's folder dialog shows the folders under the home folder.
        Dim chosen = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "app-tests-" & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(chosen)
        Dim done = Ui.Post(Sub() f.btnBrowse.PerformClick())
        Dim dialog = Ui.Dialog("DialogForm")
        Ui.Do(Sub()
                  Dim tree = dialog.Controls.OfType(Of TreeView)().First()
                  ' Reflection sets the dialog tree's SelectedPath property as a click on the
                  ' folder would.
                  tree.GetType().GetProperty("SelectedPath").SetValue(tree, chosen)
                  dialog.AcceptButton.PerformClick()
              End Sub)
        Ui.Await(done)
        Assert.Equal(chosen, Ui.Get(Function() f.txtOutput.Text))
        Assert.Equal(chosen, PDFConverter.Config.ConvertOutputFolder)

        Ui.Do(Sub() f.btnOpenFolder.PerformClick())
        Assert.Equal({chosen}, Ui.Opened())
        ' Delete succeeds only because nothing was written into the chosen folder.
        Directory.Delete(chosen)
    End Sub

    <Fact>
    Public Sub ConvertsAPdfToEachFormatOfTheList()
        DropOnPanel(Ui.Sample("second.pdf"))
        Dim formats = Ui.Get(Function() f.cmbOutputFormat.Items.Cast(Of String)().ToArray())
        For index = 0 To formats.Length - 1
            ' A copy of the loop variable, so the lambda reads this iteration's index.
            Dim chosen = index
            Ui.Do(Sub() f.cmbOutputFormat.SelectedIndex = chosen)
            Dim message = Convert()

            Dim extension = PDFConverter.Config.GetOutputFormatExtension(formats(index))
            ' Image formats write into a folder named after the file, one numbered file per page:
            ' png gives second/second-1.png; other formats give second.docx and the like.
            Dim expected = If(extension = "jpg" OrElse extension = "png",
                              Path.Combine(Output, "second", "second-1." & extension),
                              Path.Combine(Output, "second." & extension))
            Assert.True(File.Exists(expected) AndAlso New FileInfo(expected).Length > 0, expected)
            Assert.Equal(enumConvertedStatus.Success, Rows()(0).Status)
            ' The finish message carries the count of converted files, 1 here.
            Assert.Contains(String.Format(Lang.Get("FinishedTips", False, False), 1), message)
        Next
        ' Read after the loop, from the text output the list's txt format wrote.
        Assert.Contains("Second file page 1", File.ReadAllText(Path.Combine(Output, "second.txt")))
        Assert.Contains(Output, Ui.Opened())
    End Sub

    <Fact>
    Public Sub ConvertsWordPowerPointAndExcelToPdf()
        SwitchTo(1)
        DropOnPanel(Ui.Sample("word.docx"), Ui.Sample("slides.pptx"), Ui.Sample("sheet.xlsx"))
        Convert()
        Assert.All(Rows(), Sub(row) Assert.Equal(enumConvertedStatus.Success, row.Status))
        Assert.Contains("Page 1 of sample", Ui.PdfText(Path.Combine(Output, "word.pdf")))
        Assert.Contains("Second file page 1", Ui.PdfText(Path.Combine(Output, "slides.pdf")))
        Assert.Contains("alpha", Ui.PdfText(Path.Combine(Output, "sheet.pdf")))
    End Sub

    <Fact>
    Public Sub MergesThePdfsInTheShownOrder()
        SwitchTo(2)
        DropOnPanel(Ui.Sample("sample.pdf"), Ui.Sample("second.pdf"))
        Dim shown = Names()
        Assert.Contains(String.Format(Lang.Get("MergeFinishedTips", False, False), 2), Convert())

        ' The merged file is named after the top row: sample.pdf on top gives sample-merged.pdf.
        Dim merged = Ui.PdfText(Path.Combine(Output, Path.GetFileNameWithoutExtension(shown(0)) & "-merged.pdf"))
        Dim first = merged.IndexOf(If(shown(0) = "second.pdf", "Second file page 1", "Page 1 of sample"))
        ' InRange from 0 also rules out a missing first text (-1), and the upper bound puts the
        ' top file's text before the other's.
        Assert.InRange(first, 0, merged.IndexOf(If(shown(0) = "second.pdf", "Page 1 of sample", "Second file page 1")))
        Assert.All(Rows(), Sub(row) Assert.Equal(enumConvertedStatus.Success, row.Status))
    End Sub

    <Fact>
    Public Sub AnExpiredLicenceShowsTheReminderAndConvertsOnlyPagesOneToFive()
        Assert.True(Passport.Passport.Instance.IsExpired)
        DropOnPanel(Ui.Sample("sample.pdf"))
        ' The txt entry is found by its key, since keys and shown items share one order.
        Ui.Do(Sub() f.cmbOutputFormat.SelectedIndex = Array.IndexOf(PDFConverter.Config.GetOutputFormats(enumConvertType.FromPdf).Keys.ToArray(), "txt"))
        Dim done = Ui.Post(Sub() f.btnConvert.PerformClick())
        ' The reminder names the page limit before the conversion goes on.
        Assert.Contains(Lang.Get("LimitsPdf1", False, False).Trim(), Ui.Dismiss("Form"))
        Ui.Dismiss("MessageBoxForm")
        Ui.Await(done)
        Dim text = File.ReadAllText(Path.Combine(Output, "sample.txt"))
        Assert.Contains("Page 5 of sample", text)
        Assert.DoesNotContain("Page 6 of sample", text)

        SwitchTo(2)
        DropOnPanel(Ui.Sample("second.pdf"), Ui.Sample("sample.pdf"))
        Convert()
        Dim merged = Directory.GetFiles(Output, "*-merged.pdf").Single()
        ' second.pdf and sample.pdf merge into five pages, the same limit as the text output.
        Assert.Equal("5", Ui.Run("qpdf", "--show-npages", merged).Trim())
    End Sub

    <Fact>
    Public Sub CancelOnTheProcessingWindowStopsTheRun()
        DropOnPanel(Ui.Sample("sample.pdf"), Ui.Sample("second.pdf"), Ui.Sample("picture.pdf"))
        ' Format 0 is the one whose output picture.docx is checked at the end.
        Ui.Do(Sub() f.cmbOutputFormat.SelectedIndex = 0)
        Dim done = Ui.Post(Sub() f.btnConvert.PerformClick())
        Ui.Dismiss("Form")
        Dim processing = CType(Ui.Dialog("frmProcessing"), frmProcessing)
        ' Cancel only after a row is converting, so a run is stopped midway.
        Ui.WaitFor(Function() Rows().Any(Function(r) r.Status = enumConvertedStatus.Converting))
        Ui.Do(Sub() processing.btnCancel.PerformClick())
        Ui.Await(done)
        ' The pause leaves time for a finish message to appear if the run went on.
        Threading.Thread.Sleep(2000)
        Assert.DoesNotContain(Ui.Get(Function() Application.OpenForms.Cast(Of Form)().ToArray()), Function(x) x.GetType().Name = "MessageBoxForm")
        Assert.Contains(Rows(), Function(r) r.Status = enumConvertedStatus.Failed)
        ' The last row never started, so it keeps the status None.
        Assert.Equal(enumConvertedStatus.None, Rows().Last().Status)
        Assert.False(File.Exists(Path.Combine(Output, "picture.docx")))
    End Sub

    <Fact>
    Public Sub TheProcessingWindowTakesTheJobsProgressAndClosesWhenTheJobEnds()
        ' The job runs on a thread of its own: the bar must still change on the window's.
        Dim offThread = False
        Dim processing As frmProcessing = Nothing
        Ui.Await(Ui.Post(Sub()
                             processing = New frmProcessing()
                             ' InvokeRequired is True when the bar is repainted from another
                             ' thread; any such repaint sets offThread.
                             AddHandler processing.progressBar.Invalidated, Sub() offThread = offThread OrElse processing.InvokeRequired
                             processing.SetProcessCallback(Sub(sender, e)
                                                               ' The callback runs as the job, setting the range 0
                                                               ' to 2 and the progress 1.
                                                               sender.SetProgressBarRange(0, 2)
                                                               sender.Progress = 1
                                                           End Sub)
                             ' ShowDialog returns only when the window closes at the job's end.
                             processing.ShowDialog()
                         End Sub))
        Assert.False(offThread)
        Assert.Equal(1, Ui.Get(Function() processing.Progress))
    End Sub

    <Fact>
    Public Sub TheHelpMenuTheAccountAndMessageButtonsAndExit()
        Dim done = Ui.Post(Sub() f.AboutToolStripMenuItem.PerformClick())
        ' The About dialog's text must name the program and its version.
        Dim about = Ui.Dismiss("frmAbout")
        Ui.Await(done)
        Assert.Contains(PDFConverter.Config.AppInfo.Name, about)
        Assert.Contains(PDFConverter.Config.AppVersion, about)

        For Each item In {f.CheckForUpdatesToolStripMenuItem, f.FeedbackToolStripMenuItem}
            done = Ui.Post(Sub() item.PerformClick())
            Dim shown = Ui.Dismiss("Form")
            Ui.Await(done)
            ' The feedback form names the program's log file.
            If item Is f.FeedbackToolStripMenuItem Then Assert.Contains("PDFConverter.log", shown)
        Next
        Ui.Do(Sub() f.TechnicialSupportToolStripMenuItem.PerformClick())
        Assert.Equal({PDFConverter.Config.AppInfo.SupportUrl}, Ui.Opened())

        For Each button In {f.btnAccount, f.btnMessage}
            ' OnClick is raised on the control itself, as a user's click would.
            done = Ui.Post(Sub() Ui.Raise(button, "OnClick", EventArgs.Empty))
            Ui.Dismiss("Form")
            Ui.Await(done)
        Next

        ' Exit must close the main window.
        Assert.True(Ui.Closes(f, Sub() Ui.Await(Ui.Post(Sub() f.ExitToolStripMenuItem.PerformClick()))))
    End Sub

    <Fact>
    Public Sub TheLanguageOfTheIniIsUsedAndAChangeRerunsTheTexts()
        Assert.Equal(PDFConverter.Config.AppLanguage, Lang.CurrentLanguageName)
        ' A marker text, so the assertion below can see the menu texts being set again.
        Ui.Do(Sub() f.FileToolStripMenuItem.Text = "changed")
        ' The first language item is English, as the ini check below shows.
        Ui.Do(Sub() f.LanguageToolStripMenuItem.DropDownItems(0).PerformClick())
        Assert.Equal(Lang.Get("MenuFile", False, False), Ui.Get(Function() f.FileToolStripMenuItem.Text))
        Assert.Equal("English", Utils.INI.GetINI("Main", "Language", "", Zenvitor.CommUtilities.Config.AppConfigFile))
    End Sub
End Class

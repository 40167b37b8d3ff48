Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's windows on one UI thread with a message loop, as the start does, lets a
''' test act there, and finds the dialogs that the windows open so that a test can answer them.
''' </summary>
Friend Module Ui
    Private ReadOnly m_ui As New Control()
    Private ReadOnly m_shows As New Dictionary(Of Form, Integer)
    Private ReadOnly m_answered As New Dictionary(Of Form, Integer)
    Private m_converter As PDFConverter.frmMain
    Private m_browser As QuabeDor.frmMain

    ''' <summary>
    ''' A folder of its own for the run's output, and an xdg-open that only logs what it is given.
    ''' </summary>
    Friend ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "app-tests-" & Process.GetCurrentProcess().Id)
    Friend ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Private ReadOnly OpenLog As String = Path.Combine(Work, "bin", "xdg-open.log")

    Sub New()
        Directory.CreateDirectory(Path.Combine(Work, "bin"))
        Dim opener = Path.Combine(Work, "bin", "xdg-open")
        File.WriteAllText(opener, "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & OpenLog & """" & vbLf)
        Process.Start("chmod", "+x " & opener).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Path.GetDirectoryName(opener) & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' Mono's file dialog starts on the Desktop when it has no last folder, and refuses every choice while that folder is missing.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        File.Delete(Zenvitor.CommUtilities.Config.AppConfigFile)
        PDFConverter.Config.ConvertOutputFolder = Path.Combine(Work, "out")

        ' The thread must not read this module's fields while this constructor waits for it.
        Dim ready As New ManualResetEventSlim()
        Dim ui = m_ui
        Dim thread As New Thread(Sub()
                                     ui.CreateControl()
                                     ' Without a handler Mono answers an exception on this thread with Application.Exit.
                                     AddHandler Application.ThreadException, Sub(sender, e) Return
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
        thread.IsBackground = True
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        ready.Wait()
    End Sub

    Friend ReadOnly Property Converter As PDFConverter.frmMain
        Get
            If m_converter Is Nothing Then
                [Do](Sub()
                         m_converter = New PDFConverter.frmMain()
                         m_converter.Show()
                     End Sub)
            End If
            Return m_converter
        End Get
    End Property

    Friend ReadOnly Property Browser As QuabeDor.frmMain
        Get
            If m_browser Is Nothing Then
                [Do](Sub()
                         m_browser = New QuabeDor.frmMain()
                         m_browser.Show()
                     End Sub)
            End If
            Return m_browser
        End Get
    End Property

    Friend Sub [Do](action As Action)
        m_ui.Invoke(action)
    End Sub

    Friend Function [Get](Of T)(value As Func(Of T)) As T
        Return CType(m_ui.Invoke(value), T)
    End Function

    ''' <summary>
    ''' Starts the action on the UI thread without waiting for it: the event is set when it returns.
    ''' </summary>
    Friend Function Post(action As Action) As ManualResetEventSlim
        Dim done As New ManualResetEventSlim()
        m_ui.BeginInvoke(Sub()
                             Try
                                 action()
                             Finally
                                 done.Set()
                             End Try
                         End Sub)
        Return done
    End Function

    Friend Sub Await(done As ManualResetEventSlim)
        If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException()
    End Sub

    ''' <summary>
    ''' Runs an action that closes the window, whose closing ends the process: a Closing handler
    ''' that throws stops it before that. True when the window began to close.
    ''' </summary>
    Friend Function Closes(window As Form, action As Action) As Boolean
        Dim closing = False
        Dim stopper As ComponentModel.CancelEventHandler = Sub(sender, e)
                                                              closing = True
                                                              Throw New OperationCanceledException()
                                                          End Sub
        AddHandler window.Closing, stopper
        Try
            action()
        Finally
            RemoveHandler window.Closing, stopper
        End Try
        Return closing
    End Function

    Friend Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 180)
        Dim until = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Throw New TimeoutException()
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Waits for the next showing of a form whose type has this name (MessageBoxForm for MsgBox).
    ''' </summary>
    Friend Function Dialog(typeName As String) As Form
        Dim found As Form = Nothing
        WaitFor(Function()
                    found = [Get](Function() NextShown(typeName))
                    Return found IsNot Nothing
                End Function)
        Return found
    End Function

    Private Function NextShown(typeName As String) As Form
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If Not m_shows.ContainsKey(f) Then
                m_shows(f) = If(f.Visible, 1, 0)
                m_answered(f) = 0
                AddHandler f.VisibleChanged, Sub() If f.Visible Then m_shows(f) += 1
            End If
            If f.GetType().Name = typeName AndAlso f.Visible AndAlso m_shows(f) > m_answered(f) Then
                m_answered(f) = m_shows(f)
                Return f
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Closes the next dialog of this type and gives back the texts it showed.
    ''' </summary>
    Friend Function Dismiss(typeName As String) As String
        Dim f = Dialog(typeName)
        Return [Get](Function()
                         ' MsgBox draws its text itself and keeps it in a field.
                         Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                         Dim texts = String.Join(vbLf, f.Controls.Cast(Of Control)().Select(Function(c) c.Text).Prepend(f.Text).
                                                 Append(message?.GetValue(f)))
                         f.Close()
                         Return texts
                     End Function)
    End Function

    ''' <summary>
    ''' What the program handed to the desktop's opener since the last call.
    ''' </summary>
    Friend Function Opened(Optional seconds As Integer = 10) As String()
        Dim until = Now.AddSeconds(seconds)
        Do Until File.Exists(OpenLog) OrElse Now > until
            Thread.Sleep(50)
        Loop
        If Not File.Exists(OpenLog) Then Return {}
        Thread.Sleep(200)
        Dim lines = File.ReadAllLines(OpenLog)
        File.Delete(OpenLog)
        Return lines
    End Function

    ''' <summary>
    ''' Raises a protected On... method, as the control's own event would.
    ''' </summary>
    Friend Sub Raise(target As Control, method As String, e As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
                                   Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Friend Function FileDrop(ParamArray files As String()) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.All, DragDropEffects.Link)
    End Function

    ''' <summary>
    ''' Chooses files in the open dialog that Mono shows, as a user types them in.
    ''' </summary>
    Friend Sub ChooseFiles(ParamArray files As String())
        Dim dialog = Ui.Dialog("DialogForm")
        [Do](Sub()
                 dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text =
                     String.Join(" ", files.Select(Function(f) """" & f & """"))
                 dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
             End Sub)
    End Sub

    ''' <summary>
    ''' Runs a tool and gives back what it printed.
    ''' </summary>
    Friend Function Run(tool As String, ParamArray args As String()) As String
        Using p = Process.Start(New ProcessStartInfo(tool, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
                                    .UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    Friend Function PdfText(file As String) As String
        Return Run("pdftotext", file, "-")
    End Function

    Friend Function Sample(name As String) As String
        Return Path.Combine(Data, name)
    End Function
End Module

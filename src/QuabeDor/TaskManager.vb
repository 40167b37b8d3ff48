' Runs one conversion task described by a task object: the constructor parses it into Args, Start
' moves the work onto a new thread running StartAsync, and Stop aborts that thread. StartAsync
' sets up the processor client and app settings, then checks the action and the input files. It
' passes the task to the processor that matches the action, with OnProgress and OnDebug as its
' callbacks, and finally records the processor's state at progress 100. Every state change goes
' into a status dictionary under a lock and raises OnStateChanged, while Query hands out copies of
' that dictionary. A shared dictionary keyed by task id lets other code find an instance again.
Imports ZenvitorPDFUtils
Imports ZenvitorPDFUtils.Processors
Imports Zenvitor.CommUtilities

Namespace QuabeDor
Public Class TaskManager
#Region "static"
    ''' <summary>
    ''' Shared by all instances and keyed by task id; AddTask is the only code here that writes to
    ''' it.
    ''' </summary>
    Private Shared m_dict As New Dictionary(Of String, TaskManager)
    ''' <summary>
    ''' Gives Nothing for an unknown id instead of throwing, so callers must check the result.
    ''' </summary>
    Public Shared Function GetTask(taskId As String) As TaskManager
        If m_dict.ContainsKey(taskId) Then
            Return m_dict(taskId)
        End If

        Return Nothing
    End Function
#End Region
#Region "member"
    ''' <summary>
    ''' The handler runs on whichever thread changed the state: the caller's thread for Start and
    ''' Stop, and the worker thread for progress and the final result.
    ''' </summary>
    Public Delegate Sub OnStateChangedEventHandler(sender As TaskManager, e As Object)
    ''' <summary>
    ''' Raised after each UpdateStatus, with the status dictionary itself as e rather than a copy.
    ''' </summary>
    Public Event OnStateChanged As OnStateChangedEventHandler


    ''' <summary>
    ''' Filled by the constructor; StartAsync later overwrites OutputDir with the configured output
    ''' folder.
    ''' </summary>
    Public Property Args As Args = Nothing

    Private m_task_obj As Object = Nothing
    ''' <summary>
    ''' Holds the keys task_id, state, state_desc and progress; Query returns a copy of it.
    ''' </summary>
    Private m_status As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Set by StartAsync from CheckInputFiles and used only to count failed files.
    ''' </summary>
    Private m_input_files As List(Of FileMetaInfo) = Nothing
    ''' <summary>
    ''' Created by Start and aborted by Stop; it stays Nothing when StartAsync is called directly.
    ''' </summary>
    Private m_thread As System.Threading.Thread = Nothing
    ''' <summary>
    ''' Collects the processors' debug output and this class's own messages, in the order they
    ''' arrive.
    ''' </summary>
    Private m_debugs As New List(Of Object)
#End Region
#Region "function"
    ''' <summary>
    ''' Only task_id is recorded here, so Query before Start returns a dictionary with that single
    ''' key.
    ''' </summary>
    Public Sub New(taskObj As Object)
        m_task_obj = taskObj
        Args = Args.Parse(m_task_obj)
        UpdateDict("task_id", Args.TaskID)
    End Sub

    ''' <summary>
    ''' Overwrites an existing entry with the same id, so the last task registered wins; registering
    ''' does not start the task.
    ''' </summary>
    Public Shared Sub AddTask(taskId As String, task As TaskManager)
        If m_dict.ContainsKey(taskId) Then
            m_dict(taskId) = task
        Else
            m_dict.Add(taskId, task)
        End If
    End Sub
    ''' <summary>
    ''' Takes the lock so that writes from the worker thread cannot interleave with the copy Query
    ''' makes.
    ''' </summary>
    Private Sub UpdateDict(key As String, val As Object)
        SyncLock m_status
            If m_status.ContainsKey(key) Then
                m_status(key) = val
            Else
                m_status.Add(key, val)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Progress defaults to 0, so a state change that passes no progress also resets progress to 0.
    ''' The event fires only after all three keys are written.
    ''' </summary>
    Private Sub UpdateStatus(state As EnumState, Optional progress As Integer = 0)
        UpdateDict("state", state)
        UpdateDict("state_desc", state.ToString())
        UpdateDict("progress", progress)
        RaiseEvent OnStateChanged(Me, m_status)
    End Sub

    ''' <summary>
    ''' Passed to each processor; every report it makes sets the state to ConvertProgress with the
    ''' processor's percentage.
    ''' </summary>
    Private Sub OnProgress(sender As Object, e As ProgressEventArgs)
        UpdateStatus(ZenvitorPDFUtils.EnumState.ConvertProgress, e.Progress)
    End Sub
    ''' <summary>
    ''' Passed to each processor as its debug callback.
    ''' </summary>
    Private Sub OnDebug(sender As Object, e As Object)
        m_debugs.Add(e)
    End Sub
    Private Sub AddDebug(e As Object)
        OnDebug(Me, e)
    End Sub
    ''' <summary>
    ''' Returns a list with the same number of entries in the same order as Inputs; StartAsync
    ''' treats any entry whose State is not Success as failed.
    ''' </summary>
    Private Function CheckInputFiles(ByVal Inputs As FileMetaInfo()) As List(Of FileMetaInfo)
        UpdateStatus(EnumState.CheckingFiles, 0)
        Dim files As New List(Of FileMetaInfo)
        For Each file In Inputs
            Try
                ' Files of an Unknown type skip the state check and are added unchanged.
                If FileInfo.GetFileType(file.FileName) <> EnumFileType.Unknown Then
                    file.State = FileInfo.CheckFileState(file.FileName, file.Password, file.Exception)
                End If
            Catch ex As Exception
                ' The exception is logged and swallowed, so one bad file does not stop the checks
                ' on the others.
                Logger.Log.e(ex)
            End Try
            ' A file whose check throws is still listed, with the State it had before.
            files.Add(file)
        Next
        Return files
    End Function

    ''' <summary>
    ''' The state is set on the caller's thread before the worker starts, so a Query right after
    ''' Start already shows CheckingFiles. The method returns at once.
    ''' </summary>
    Public Overloads Sub Start()
        UpdateStatus(EnumState.CheckingFiles)
        m_thread = New Threading.Thread(AddressOf Me.StartAsync)
        m_thread.Start()
    End Sub
    ''' <summary>
    ''' Being public, it can also run synchronously on the caller's thread; in that case m_thread is
    ''' Nothing, so Stop does nothing.
    ''' </summary>
    Public Sub StartAsync()
        ' These setup steps come before the Try, so the Failure handling in its Catch does not
        ' cover them.
        Processors.CloudPDFConvert.SetClientInfo("Zenvitor", CommInfo.AppInfo.Name, CommInfo.AppInfo.LanguageCode, CommInfo.AppInfo.Version, HardwareInfo.FingerPrint(), Config.APIToken)
        Settings.AppLanguageCode = CommInfo.AppInfo.LanguageCode
        Settings.AppPurchaseUrl = Config.GetPurchaseShortUrl()
        Settings.AppCouponPurchaseUrl = Config.GetCouponPurchaseShortUrl()
        ' The activation flag handed to the processors follows the expiry check alone.
        If Passport.Passport.Instance.IsExpired Then
            Settings.AppActivated = False
        Else
            Settings.AppActivated = True
        End If
        ' Written to the debug list rather than to a log.
        AddDebug(String.Format("AppActivated: {0}, AppLanguageCode: {1}", Settings.AppActivated, Settings.AppLanguageCode))
        Try
            Args.OutputDir = Config.OutputFolder
            ' If the action matches none of the cases below, result stays this fresh object, and
            ' its default State is what gets reported.
            Dim result As New ProcessResult
            Dim action As Actions.enumActionType = Actions.GetActionType(Args.Action)
            ' An unsupported action fails the task before any input file is touched.
            If action = Actions.enumActionType.Unsupported Then
                result.State = ZenvitorPDFUtils.EnumState.Failure
                result.Exception = New Exception("Please pass a valid task json file and make sure the action name is supported")
                ' Jumps straight to the final status update; no processor runs.
                GoTo EXT
            End If
            ' A missing or empty input list ends the task without running any file check.
            If Args.Inputs Is Nothing OrElse Args.Inputs.Count <= 0 Then
                result.State = CType(-5, ZenvitorPDFUtils.EnumState)
                result.Exception = New Exception("There is no input file in task json")
                GoTo EXT
            End If

            Dim failed As Integer = 0
            ' The state becomes CheckingFiles while the files are checked.
            Me.m_input_files = Me.CheckInputFiles(Me.Args.Inputs)
            Me.m_input_files.ForEach(Sub(item As FileMetaInfo)
                                         If item.State <> ZenvitorPDFUtils.EnumState.Success Then failed = failed + 1
                                     End Sub)
            ' A single bad file fails the whole task: for example, three inputs with one failing
            ' give failed = 1, and nothing is converted.
            If failed <> 0 Then
                result.State = CType(-5, ZenvitorPDFUtils.EnumState)
                result.Exception = New Exception("The file is invalid, please check the input section for more details")
                GoTo EXT
            End If
            ' Progress is reset to 0 before the processor starts reporting through OnProgress.
            UpdateStatus(ZenvitorPDFUtils.EnumState.ConvertProgress, 0)
            ' Every case passes Args.Inputs, the output directory and GetArgs(Nothing) to its
            ' processor. ConvertPriority is set only for the Word, PPT, Excel, HTML and Text
            ' conversions.
            Select Case action
                Case Actions.enumActionType.PdfToWord
                    Dim opt As PdfToWord.Options = New PdfToWord.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    opt.ConvertPriority = Config.ConvertPriority
                    result = PdfToWord.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.PdfToPpt
                    Dim opt As PdfToPPT.Options = New PdfToPPT.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    opt.ConvertPriority = Config.ConvertPriority
                    result = PdfToPPT.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.PdfToExcel
                    Dim opt As PdfToExcel.Options = New PdfToExcel.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    opt.ConvertPriority = Config.ConvertPriority
                    result = PdfToExcel.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.PdfToHTML
                    Dim opt As PdfToHtml.Options = New PdfToHtml.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    opt.ConvertPriority = Config.ConvertPriority
                    result = PdfToHtml.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.PdfToText
                    Dim opt As PdfToText.Options = New PdfToText.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    opt.ConvertPriority = Config.ConvertPriority
                    result = PdfToText.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.PdfToImage
                    Dim opt As PdfToImage.Options = New PdfToImage.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = PdfToImage.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.MergePdf
                    Dim opt As MergePDF.Options = New MergePDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = MergePDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.ImageToPdf
                    Dim opt As ImageToPDF.Options = New ImageToPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = ImageToPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.SplitPdf
                    Dim opt As SplitPDF.Options = New SplitPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = SplitPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.CompressPdf
                    Dim opt As CompressPDF.Options = New CompressPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = CompressPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.UnlockPdf
                    Dim opt As UnlockPDF.Options = New UnlockPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = UnlockPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.ProtectPdf
                    Dim opt As ProtectPDF.Options = New ProtectPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = ProtectPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.RotatePdf
                    Dim opt As RotatePDF.Options = New RotatePDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = RotatePDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.WordToPdf
                    Dim opt As WordToPdf.Options = New WordToPdf.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = WordToPdf.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.PPTToPdf
                    Dim opt As PPTToPDF.Options = New PPTToPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = PPTToPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.ExcelToPdf
                    Dim opt As ExcelToPDF.Options = New ExcelToPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = ExcelToPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                ' AddWatermark and AddPageNumber share the StampPdf processor, and ActionType
                ' tells it which one to do.
                Case Actions.enumActionType.AddWatermark
                    Dim opt As StampPdf.Options = New StampPdf.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.ActionType = action
                    opt.Args = Args.GetArgs(Nothing)
                    result = StampPdf.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.AddPageNumber
                    Dim opt As StampPdf.Options = New StampPdf.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.ActionType = action
                    opt.Args = Args.GetArgs(Nothing)
                    result = StampPdf.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.EditPdf
                    Dim opt As EditPDF.Options = New EditPDF.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = EditPDF.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.Ocr
                    Dim opt As OCR.Options = New OCR.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = OCR.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)
                Case Actions.enumActionType.ExtractResources
                    Dim opt As ExtractPDFResource.Options = New ExtractPDFResource.Options()
                    opt.InputFiles = Args.Inputs
                    opt.OutputDir = Args.OutputDir
                    opt.Args = Args.GetArgs(Nothing)
                    result = ExtractPDFResource.Instance.Convert(opt, AddressOf OnProgress, AddressOf OnDebug)

            End Select
' Every path ends here: the unsupported action, no inputs, failed checks and a finished processor
' all report their result.State at progress 100.
EXT:
            UpdateStatus(result.State, 100)
        Catch ex As Exception
            ' An exception here ends the task as a failure; an abort by Stop, which raises
            ' Cancelled itself, is only logged.
            Logger.Log.e(ex)
            If TypeOf ex IsNot Threading.ThreadAbortException Then UpdateStatus(ZenvitorPDFUtils.EnumState.Failure, 100)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the worker thread is alive. The abort reaches StartAsync's Catch as a
    ''' ThreadAbortException, which does not write Failure, so Cancelled at progress 0 is set here
    ''' on the caller's thread. Any exception is swallowed, so Stop never throws.
    ''' </summary>
    Public Sub [Stop]()
        Try
            If m_thread IsNot Nothing AndAlso m_thread.IsAlive Then
                m_thread.Abort()
                UpdateStatus(EnumState.Cancelled, 0)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The result is typed as Object but is a Dictionary(Of String, Object). Its keys depend on
    ''' progress: only task_id before Start, then state, state_desc and progress as well.
    ''' </summary>
    Public Function Query() As Object
        ' A copy is returned, so the worker thread's later updates cannot change it while the
        ' caller reads it.
        SyncLock m_status
            Return New Dictionary(Of String, Object)(m_status)
        End SyncLock
    End Function

#End Region

End Class
End Namespace

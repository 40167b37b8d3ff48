' Downloads one file per task into the configured output folder and reports status through
' OnStateChanged. A manager is built from a JSON task object carrying task_id, url and filename.
' The constructor does not register it, so AddTask must be called before GetTask can find it.
' Start rejects missing fields and targets outside the output folder, then downloads
' asynchronously; Query returns the last status and Stop cancels.
Imports QuabeDor
Imports Newtonsoft.Json.Linq
Imports Zenvitor.CommUtilities
Imports ZenvitorPDFUtils

Namespace QuabeDor
Public Class DownloadManager
    Private m_task_id As String = String.Empty
    Private m_task_obj = Nothing
    ''' <summary>
    ''' Tuple of task id, state, state name and progress; Nothing until Start first reports.
    ''' </summary>
    Private m_status = Nothing
    Private m_http As EasyHttp = Nothing

    ''' <summary>
    ''' Shared by all instances; AddTask with an existing id replaces the earlier manager.
    ''' </summary>
    Private Shared m_dict As New Dictionary(Of String, DownloadManager)
    Public Shared Function GetTask(taskId As String) As DownloadManager
        If m_dict.ContainsKey(taskId) Then
            Return m_dict(taskId)
        Else
            Return Nothing
        End If
    End Function

    Public Sub New(taskObj)
        m_task_obj = taskObj
        m_task_id = Utils.GetJsonValueFromKey(m_task_obj, "task_id", "")
    End Sub

    Public Event OnStateChanged(ByVal sender As DownloadManager, ByVal e As Object)

    Public Shared Sub AddTask(ByVal taskId As String, ByVal task As DownloadManager)
        If m_dict.ContainsKey(taskId) Then
            m_dict(taskId) = task
        Else
            m_dict.Add(taskId, task)
        End If
    End Sub

    Private Sub UpdateStatus(state As EnumState, Optional ByVal progress As Integer = 0)
        ' The same new tuple is both raised and later returned by Query.
        m_status = New Tuple(Of String, EnumState, String, Integer)(m_task_id, state, state.ToString, progress)
        RaiseEvent OnStateChanged(Me, m_status)
    End Sub

    Private Sub OnProgress(sender As Object, e As ZenvitorPDFUtils.Processors.ProgressEventArgs)
        UpdateStatus(EnumState.DOING, e.Progress)
    End Sub

    Private Sub OnDebug(sender As Object, e As Object)
    End Sub

    Public Sub Start()
        Try
            UpdateStatus(EnumState.RUNNING, 0)

            Dim url = Utils.GetJsonValueFromKey(m_task_obj, "url", "")
            Dim filename = Utils.GetJsonValueFromKey(m_task_obj, "filename", "")
            Dim outputFolder As String = Config.OutputFolder
            Dim output As String = IO.Path.Combine(outputFolder, filename)
            ' With an empty url or filename nothing downloads, and the status is FAILURE.
            If Not String.IsNullOrEmpty(url) AndAlso Not String.IsNullOrEmpty(filename) Then
                ' Rejects names that escape the folder, such as ..\x.pdf, or an absolute path,
                ' which Path.Combine returns unchanged.
                If Not IsInsideFolder(outputFolder, output) Then
                    UpdateStatus(EnumState.FAILURE, 100)
                    Return
                End If
                m_http = New EasyHttp
                m_http.DownloadFileAsync(url, _
                                  Sub(ss, ee)
                                      UpdateStatus(EnumState.RUNNING, ee.ProgressPercentage)
                                  End Sub, _
                             Sub(ss, ee)
                                 If ee.Error Is Nothing Then
                                     UpdateStatus(EnumState.COMPLETED, 100)
                                 Else
                                     UpdateStatus(EnumState.FAILURE, 100)
                                 End If
                             End Sub, _
                False, output)
            Else
                UpdateStatus(EnumState.FAILURE, 100)
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    Private Shared Function IsInsideFolder(baseFolder As String, path As String) As Boolean
        ' The trailing separator keeps a sibling folder with the same prefix from matching: with
        ' base C:\Out, C:\Output\a.pdf fails and C:\Out\a.pdf passes; case is ignored.
        Dim root As String = IO.Path.GetFullPath(baseFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim full As String = IO.Path.GetFullPath(path)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub [Stop]()
        Try
            ' Before Start creates m_http this throws and the exception is swallowed, so the call
            ' does nothing.
            m_http.CancelDownload()
        Catch ex As Exception

        End Try
    End Sub

    Public Function Query()
        Return m_status
    End Function

End Class
End Namespace

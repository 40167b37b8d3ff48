' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' A real HTTP download into a file, with System.Net.WebClient.

Imports System.ComponentModel
Imports System.IO
Imports System.Net

Namespace Zenvitor.CommUtilities
''' <summary>
''' One HTTP download into a file, with System.Net.WebClient. The completed handler always runs:
''' with Error set when the download failed or was cancelled (a partial file is then deleted).
''' </summary>
Public Class EasyHttp
    Private m_client As WebClient = Nothing

    ''' <summary>Starts the download and returns at once; flag is accepted and not used.</summary>
    Public Sub DownloadFileAsync(url As String, progress As DownloadProgressChangedEventHandler, completed As AsyncCompletedEventHandler,
                                 flag As Boolean, outputFile As String)
        Try
            Utils.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(outputFile)))
            m_client = New WebClient()
            ' WebClient raises both events on pool threads, in any order: the gate keeps a progress
            ' handler from running with, or after, the completed one.
            Dim gate As New Object()
            Dim done As Boolean = False
            If progress IsNot Nothing Then AddHandler m_client.DownloadProgressChanged,
                Sub(sender, e)
                    SyncLock gate
                        If Not done Then progress(sender, e)
                    End SyncLock
                End Sub
            AddHandler m_client.DownloadFileCompleted,
                Sub(sender, e)
                    SyncLock gate
                        done = True
                        If e.Error IsNot Nothing OrElse e.Cancelled Then
                            Try
                                File.Delete(outputFile)
                            Catch ex As Exception
                            End Try
                            If e.Error Is Nothing Then e = New AsyncCompletedEventArgs(New OperationCanceledException("The download was cancelled."), True, e.UserState)
                        End If
                        completed?.Invoke(sender, e)
                    End SyncLock
                End Sub
            m_client.DownloadFileAsync(New Uri(url), outputFile)
        Catch ex As Exception
            Log.Library.e(ex)
            completed?.Invoke(Me, New AsyncCompletedEventArgs(ex, False, Nothing))
        End Try
    End Sub

    Public Sub CancelDownload()
        m_client?.CancelAsync()
    End Sub
End Class
End Namespace

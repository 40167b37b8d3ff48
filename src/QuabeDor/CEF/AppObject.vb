Imports CefSharp.WinForms
Imports Newtonsoft.Json

Namespace QuabeDor.CEF
''' <summary>
''' The object that the page calls as AppObject: request takes {"action": ..., "data": {...}},
''' hands it to the window's callback and returns the reply as JSON.
''' </summary>
Public Class AppObject
    Private ReadOnly m_callback As Func(Of AppObject, String, Object)

    Public Sub New(browser As ChromiumWebBrowser, callback As Func(Of AppObject, String, Object))
        m_callback = callback
    End Sub

    Public Function Request(json As String) As String
        Dim reply As Object = m_callback(Me, json)
        ' A running task's worker thread may change the reply (its live status dictionary) while it
        ' is written; the writer then throws, and the reply is written again.
        For attempt As Integer = 1 To 100
            Try
                Return JsonConvert.SerializeObject(reply)
            Catch ex As InvalidOperationException When attempt < 100
            End Try
        Next
        Return Nothing
    End Function
End Class
End Namespace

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
        Return JsonConvert.SerializeObject(m_callback(Me, json))
    End Function
End Class
End Namespace

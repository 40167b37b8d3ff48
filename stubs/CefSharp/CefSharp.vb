' A plain stand-in for CefSharp, the Chromium browser host, which no registry here serves and
' which does not run under Mono. It renders nothing: the browser control shows its address, keeps
' the objects registered for the page so that whoever plays the page can reach them by name, and
' hands a real file drop to its DragHandler.

Namespace CefSharp
Public Class CefSettings
    Public ReadOnly Property CefCommandLineArgs As New Dictionary(Of String, String)
End Class

Public Class Cef
    Public Shared ReadOnly Property IsInitialized As Boolean = False

    Public Shared Sub EnableHighDPISupport()
    End Sub

    Public Shared Function Initialize(settings As CefSettings) As Boolean
        _IsInitialized = True
        Return True
    End Function
End Class

''' <summary>
''' The browser's context menu: the handler removes the entries that it does not want shown.
''' </summary>
Public Interface IContextMenuHandler
    Sub OnBeforeContextMenu(menuItems As IList(Of String))
End Interface

''' <summary>
''' A file dialog that the page opens: the handler returns the files chosen.
''' </summary>
Public Interface IDialogHandler
    Function OnFileDialog(acceptFilters As List(Of String), multiselect As Boolean) As List(Of String)
End Interface

''' <summary>
''' Files dragged onto the page: True refuses the drop.
''' </summary>
Public Interface IDragHandler
    Function OnDragEnter(dropFiles As IList(Of String)) As Boolean
End Interface
End Namespace

Namespace CefSharp.WinForms
Public Class ChromiumWebBrowser
    Inherits Control

    Public ReadOnly Property Address As String
    Public ReadOnly Property JsObjects As New Dictionary(Of String, Object)
    Public Property MenuHandler As IContextMenuHandler
    Public Property DialogHandler As IDialogHandler
    Public Property DragHandler As IDragHandler

    Public Event IsBrowserInitializedChanged As EventHandler

    Public Sub New(address As String)
        _Address = address
        Text = address
    End Sub

    Public Sub RegisterJsObject(name As String, objectToBind As Object, camelCaseJavascriptNames As Boolean)
        JsObjects(name) = objectToBind
    End Sub

    Public Sub CloseDevTools()
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        RaiseEvent IsBrowserInitializedChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        Dim files = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If files IsNot Nothing AndAlso DragHandler IsNot Nothing AndAlso DragHandler.OnDragEnter(files) Then
            e.Effect = DragDropEffects.None
        End If
    End Sub
End Class
End Namespace

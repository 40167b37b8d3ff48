Imports CefSharp

Namespace QuabeDor.CEF
''' <summary>
''' The page shows no browser menu.
''' </summary>
Public Class MenuHandler
    Implements IContextMenuHandler

    Public Sub OnBeforeContextMenu(menuItems As IList(Of String)) Implements IContextMenuHandler.OnBeforeContextMenu
        menuItems.Clear()
    End Sub
End Class

''' <summary>
''' A file dialog that the page opens goes to the callback; the files it returns go back to the page.
''' </summary>
Public Class DialogHandler
    Implements IDialogHandler

    Private ReadOnly m_callback As Func(Of List(Of String), Boolean, List(Of String))

    Public Sub New(callback As Func(Of List(Of String), Boolean, List(Of String)))
        m_callback = callback
    End Sub

    Public Function OnFileDialog(acceptFilters As List(Of String), multiselect As Boolean) As List(Of String) Implements IDialogHandler.OnFileDialog
        Return m_callback(acceptFilters, multiselect)
    End Function
End Class

''' <summary>
''' Files dragged onto the page go to the callback; its answer says whether the drag is refused.
''' </summary>
Public Class DragDropHandler
    Implements IDragHandler

    Private ReadOnly m_callback As Func(Of IList(Of String), Boolean)

    Public Sub New(callback As Func(Of IList(Of String), Boolean))
        m_callback = callback
    End Sub

    Public Function OnDragEnter(dropFiles As IList(Of String)) As Boolean Implements IDragHandler.OnDragEnter
        Return m_callback(dropFiles)
    End Function
End Class
End Namespace

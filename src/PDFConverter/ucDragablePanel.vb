Imports Zenvitor.CommUtilities

Namespace PDFConverter
''' <summary>
''' The panel that holds a tab's rows; a file drop raises OnDragFiles with the files whose
''' lowercased extension is allowed, as ucDragFileTips filters them.
''' </summary>
Public Class ucDragablePanel
    Inherits Panel

    Public Event OnDragFiles(ByVal sender As Object, ByVal e As List(Of String))

    Public Property AllowedDragFileExtensions() As String() = Nothing

    Protected Overrides Sub OnDragEnter(ByVal drgevent As DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        If drgevent.Data.GetDataPresent(DataFormats.FileDrop, True) Then drgevent.Effect = DragDropEffects.Link
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
        MyBase.OnDragDrop(drgevent)
        Dim filepaths = TryCast(drgevent.Data.GetData(DataFormats.FileDrop), String())
        If filepaths Is Nothing Then Return
        Dim files = filepaths.Where(Function(f) Utils.InArray(IO.Path.GetExtension(f).ToLower, AllowedDragFileExtensions)).ToList()
        If files.Count > 0 Then RaiseEvent OnDragFiles(Me, files)
    End Sub
End Class
End Namespace

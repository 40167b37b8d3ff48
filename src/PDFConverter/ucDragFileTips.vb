Imports Zenvitor.CommUtilities
Imports System.IO

Namespace PDFConverter
Public Class ucDragFileTips

  Public Event OnDragFiles(ByVal sender As Object, ByVal e As List(Of String))
  Public Event OnAddFiles(ByVal sender As Object, ByVal e As System.EventArgs)

#Region "Define variables"
    ''' <summary>
    ''' Compared with the lowercased extension including its dot, so "Report.PDF" is checked as
    ''' ".pdf".
    ''' </summary>
    Public Property AllowedDragFileExtensions() As String() = Nothing
#End Region

#Region "Public Sub"
  ''' <summary>
  ''' Initial.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    Me.Dock = DockStyle.Fill 'Dock to fill
    Me.AllowDrop = True 'InitializeDragDropFiles
  End Sub
  ''' <summary>
  ''' UpdateLanguageText.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub UpdateLanguageText()
    Me.Font = Fonts.Font12

    lblTitle.Font = Fonts.Font22Bold
    lblTitle.Text = Lang.Get("DragFiles", False, False) 'Drag files here
    ' Caps the width at the control's width so the autosized label ellipsizes long translations;
    ' it is set after the new font so the height fits that font.
    lblTitle.MaximumSize = New Size(Me.Width, lblTitle.Height)

    btnAddFiles.Font = Fonts.Font16
    btnAddFiles.Text = Lang.Get("AddFiles", False, False) 'Add files...

    ReCenter()
  End Sub

  ''' <summary>
  ''' ReCenter.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub ReCenter()
    ' Resize subscribers receive Nothing as the event args here.
    OnResize(Nothing)
  End Sub
#End Region

#Region "Event"
  ''' <summary>
  ''' Form load.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)

    OnResize(e)

#Region "Click events"
    AddHandler btnAddFiles.Click, Sub(ss, ee)
                                    RaiseEvent OnAddFiles(ss, ee)
                                  End Sub
#End Region

#Region "Drag and drop swtich"
    ' Drag events reach the child under the pointer, not this control, so each child gets its own
    ' handlers.
    For Each cc In New Control() {Me, lblTitle, btnAddFiles}
      'Drag and drop
      AddHandler cc.DragDrop, AddressOf DragDropProcess
      AddHandler cc.DragEnter, AddressOf DragEnterProcess
    Next
#End Region
  End Sub

  ''' <summary>
  ''' Resize.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
    MyBase.OnResize(e)

    ' Puts the label half its height above center; with height 568 and a 36-high label the top is
    ' 248, so the button sits at 304.
    lblTitle.Top = (Me.Height - lblTitle.Height) / 2 - lblTitle.Height / 2
    lblTitle.Left = (Me.Width - lblTitle.Width) / 2

    btnAddFiles.Top = lblTitle.Bottom + 20
    btnAddFiles.Left = (Me.Width - btnAddFiles.Width) / 2
  End Sub
#End Region

#Region "Drag and Drop"
  ''' <summary>
  ''' Drag files in this usercontrol and drop.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="drgevent"></param>
  ''' <remarks></remarks>
  Private Sub DragDropProcess(ByVal sender As Object, ByVal drgevent As System.Windows.Forms.DragEventArgs)
    Try
      Dim files As New List(Of String)
      ' Without a file list this is Nothing, the loop throws into the empty Catch, and nothing is
      ' raised.
      Dim filepaths As String() = CType(drgevent.Data.GetData(DataFormats.FileDrop), String())
      For Each filepath As String In filepaths
        If Utils.InArray(Path.GetExtension(filepath).ToLower, AllowedDragFileExtensions) Then 'Files allowed
          files.Add(filepath)
        End If
      Next
      If files.Count > 0 Then
        'Raise event
        RaiseEvent OnDragFiles(Me, files)
      End If
    Catch ex As Exception
      'Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Drag file entered.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="drgevent"></param>
  ''' <remarks></remarks>
  Private Sub DragEnterProcess(ByVal sender As Object, ByVal drgevent As System.Windows.Forms.DragEventArgs)
    Try
      If drgevent.Data.GetDataPresent(DataFormats.FileDrop, True) Then
        ' Otherwise the effect stays None, the drop is refused and DragDrop never fires.
        drgevent.Effect = DragDropEffects.Link
      End If
    Catch ex As Exception
      'Nothing
    End Try
  End Sub
#End Region

End Class
End Namespace

Imports Zenvitor.CommUtilities
Imports ZenvitorPDFUtils.Processors

Namespace PDFConverter
''' <summary>
''' One row of a panel: the file's name, its status and the progress of its conversion. Rows dock
''' to the top, so the panel's Controls in reverse order are the rows as shown. The rows cover the
''' panel's popup menu, so a row's own menu offers to add files.
''' </summary>
Public Class ucConvertItem
    Inherits UserControl

    Public Event OnAddFiles(ByVal sender As Object, ByVal e As EventArgs)

    Private ReadOnly lblName As New Label With {.AutoEllipsis = True, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly lblStatus As New Label With {.Dock = DockStyle.Right, .TextAlign = ContentAlignment.MiddleRight}
    Private ReadOnly progressBar As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 4}

    Public ReadOnly Property FileInfo As FileInfo

    Public ReadOnly Property FileName As String
        Get
            Return FileInfo.InputFile.FileName
        End Get
    End Property

    Private m_status As enumConvertedStatus = enumConvertedStatus.None
    Public Property Status As enumConvertedStatus
        Get
            Return m_status
        End Get
        Set(value As enumConvertedStatus)
            m_status = value
            OnUIThread(Sub() lblStatus.Text = If(value = enumConvertedStatus.None, String.Empty, value.ToString()))
        End Set
    End Property

    Private m_selected As Boolean = False
    Public Property Selected As Boolean
        Get
            Return m_selected
        End Get
        Set(value As Boolean)
            m_selected = value
            OnUIThread(Sub() BackColor = If(value, SystemColors.Highlight, Color.White))
        End Set
    End Property

    Public Sub New(info As FileInfo, container As ucDragablePanel)
        FileInfo = info
        Dock = DockStyle.Top
        Height = DpiHelper.GetScaledValue(40, DpiHelper.ScaleXY.Y)
        BackColor = Color.White
        Font = Fonts.Font12
        lblName.Text = IO.Path.GetFileName(FileName)
        lblStatus.Width = DpiHelper.GetScaledValue(100, DpiHelper.ScaleXY.X)
        Controls.AddRange(New Control() {lblName, lblStatus, progressBar})

        ' A click selects this row alone among the rows of its panel.
        For Each cc As Control In New Control() {Me, lblName, lblStatus}
            AddHandler cc.Click, Sub()
                                     For Each row In container.Controls.OfType(Of ucConvertItem)()
                                         row.Selected = row Is Me
                                     Next
                                 End Sub
        Next
    End Sub

    ''' <summary>
    ''' The row is made off the window's thread, where Mono never paints a menu: it gets its menu here, on the window's thread.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        If ContextMenuStrip IsNot Nothing Then Return
        ContextMenuStrip = New ContextMenuStrip()
        ContextMenuStrip.Items.Add(Lang.Get("AddFiles", False, False) + "...", Nothing,
                                   Sub(ss, ee) RaiseEvent OnAddFiles(Me, EventArgs.Empty))
    End Sub

    Public Sub OnProgress(sender As Object, e As ProgressEventArgs)
        OnUIThread(Sub() progressBar.Value = Math.Max(0, Math.Min(100, e.Progress)))
    End Sub

    ''' <summary>
    ''' The conversion runs on the processing window's thread, so updates go through Invoke.
    ''' </summary>
    Private Sub OnUIThread(update As Action)
        If IsHandleCreated AndAlso InvokeRequired Then
            Invoke(update)
        Else
            update()
        End If
    End Sub
End Class
End Namespace

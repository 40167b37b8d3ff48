' Shows a progress window that runs a registered callback on a worker thread once the form is
' shown, and closes itself when the callback returns. The caller sets the callback with
' SetProcessCallback before showing the form. The callback gets the form and reports through
' Description, Progress and SetProgressBarRange, which marshal to the UI thread with Invoke.
' Closing early aborts the worker unless it has already finished.
Imports Zenvitor.CommUtilities

Namespace PDFConverter
Public Delegate Sub ProcessCallbackDelegate(ByVal sender As frmProcessing, ByVal e As EventArgs)

Public Class frmProcessing
    Public Property Description() As String
        Get
            Return txtDesc.Text
        End Get
        Set(ByVal value As String)
            ' Updates made before the form and text box have handles are dropped, since Invoke
            ' needs a handle.
            If Me.Created AndAlso txtDesc.Created Then
                Me.Invoke(Sub() txtDesc.Text = value)
            End If
        End Set
    End Property

    Public Property Progress() As Integer
        Get
            Return progressBar.Value
        End Get
        Set(ByVal value As Integer)
            ' Marshals the update onto the UI thread so the job thread can set it; the value must lie
            ' between the bar's Minimum and Maximum.
            Me.Invoke(Sub() progressBar.Value = value)
        End Set
    End Property

    Private m_processCallback As ProcessCallbackDelegate = Nothing
    Private m_thread As Threading.Thread = Nothing
    Private m_delegate_completed As Boolean = False

    Public Sub SetProcessCallback(ByVal callback As ProcessCallbackDelegate)
        m_processCallback = callback
    End Sub

    Public Sub SetProgressBarRange(ByVal min As Integer, ByVal max As Integer)
        ' Forces Continuous style so the bar draws the set value; call this before setting
        ' Progress so the value falls inside the new range.
        Invoke(Sub()
                   progressBar.Style = ProgressBarStyle.Continuous
                   progressBar.Minimum = min
                   progressBar.Maximum = max
               End Sub)
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = Fonts.Font12
        Dim size As Size = DpiHelper.GetScaledSize(New Size(630, 180))
        Me.MinimumSize = size
        Me.Size = size
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Me.Icon = My.Resources.icon
        btnCancel.Text = Lang.Get("Cancel", False, False)
        progressBar.Height = DpiHelper.GetScaledValue(30, DpiHelper.ScaleXY.Y)
        progressBar.Left = Config.MarginWindow * 2
        progressBar.Top = Config.MarginWindow * 2
        progressBar.Width = Me.ClientSize.Width - Config.MarginWindow * 4

        txtDesc.Left = progressBar.Left
        txtDesc.Width = progressBar.Width
        txtDesc.Top = progressBar.Bottom + Config.MarginWindow * 2

        btnCancel.Left = Me.ClientSize.Width - btnCancel.Width - Config.MarginWindow * 2
        btnCancel.Top = Me.ClientSize.Height - btnCancel.Height - Config.MarginWindow * 2

        ' Fits the height to the content plus the button and six margins, then locks the size by
        ' using it as both minimum and maximum.
        Me.Height = txtDesc.Bottom + btnCancel.Height + Config.MarginWindow * 6
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size

        Me.StartPosition = FormStartPosition.Manual
        ' Centres the window within CommInfo's window rectangle, which works only because Manual
        ' start position is set just before.
        Me.Location = Utils.GetCenterLocationInRectangle(Me.Size, CommInfo.WindowInfo.Rectangle)

        AddHandler btnCancel.Click, Sub() Me.Close()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        txtDesc.Focus()
        If Not m_processCallback Is Nothing Then
            ' The job starts only after the form is shown, so its Invoke calls find a handle; with
            ' no callback the form simply waits for Cancel.
            m_thread = New System.Threading.Thread(AddressOf Callback)
            m_thread.Start()
        End If
    End Sub

    Private Sub Callback()
        m_processCallback.Invoke(Me, EventArgs.Empty)
        ' Set before closing so OnClosing does not abort this same thread.
        m_delegate_completed = True
        Me.Invoke(Sub() Me.Close())
    End Sub

    Public Sub Hidden()
        ' Moves the form far off-screen so it vanishes at once while closing.
        Me.Top = Integer.MinValue
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        Try
            Hidden()
            ' Exceptions here are swallowed, so closing always proceeds.
            If Not m_delegate_completed Then
                If m_thread.IsAlive Then
                    m_thread.Abort()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace

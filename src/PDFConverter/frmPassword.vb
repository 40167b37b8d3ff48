Imports Zenvitor.CommUtilities

Namespace PDFConverter
''' <summary>
''' Asks for the password of a protected file; OK or Cancel is its DialogResult.
''' </summary>
Public Class frmPassword
    Inherits Form

    Private ReadOnly lblFile As New Label With {.AutoSize = True, .AutoEllipsis = True}
    Private ReadOnly txtPassword As New TextBox With {.UseSystemPasswordChar = True}
    Private ReadOnly btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private ReadOnly btnCancel As New Button With {.DialogResult = DialogResult.Cancel}

    Public Property FileName As String
    Public Property ParentContainer As Form

    Public ReadOnly Property Password As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    ''' <summary>
    ''' Layout waits for OnLoad, because the caller sets FileName and ParentContainer after
    ''' construction.
    ''' </summary>
    Public Sub New(owner As Form)
        Me.Owner = owner
        Font = Fonts.Font12
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        ' Enter presses OK and Escape presses Cancel; each button's DialogResult closes the dialog
        ' with that result.
        AcceptButton = btnOK
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblFile, txtPassword, btnOK, btnCancel})
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Icon = My.Resources.icon
        Text = "Password"
        ' Only Cancel's caption goes through Lang. OK and the title are fixed.
        btnCancel.Text = Lang.Get("Cancel", False, False)
        lblFile.Text = String.Format("{0} is protected, enter its password:", IO.Path.GetFileName(FileName))

        Dim margin = Config.MarginWindow
        ' The base size is 420x130 at 96 DPI; at 144 DPI the scale is 1.5, giving 630x195.
        ClientSize = DpiHelper.GetScaledSize(New Size(420, 130))
        lblFile.Location = New Point(margin, margin)
        ' A height of 0 leaves the height open, so the AutoSize label wraps within the width. This
        ' must come before lblFile.Bottom is read below.
        lblFile.MaximumSize = New Size(ClientSize.Width - margin * 2, 0)
        txtPassword.SetBounds(margin, lblFile.Bottom + margin, ClientSize.Width - margin * 2, txtPassword.Height)
        btnCancel.Location = New Point(ClientSize.Width - btnCancel.Width - margin, ClientSize.Height - btnCancel.Height - margin)
        ' OK sits to the left of Cancel on the same row, MarginControl apart.
        btnOK.Location = New Point(btnCancel.Left - btnOK.Width - Config.MarginControl, btnCancel.Top)
        If ParentContainer IsNot Nothing Then
            ' StartPosition is Manual, so this location holds. Without ParentContainer, the
            ' location is left unset here.
            Location = Utils.GetCenterLocationInRectangle(Size, ParentContainer.Bounds)
        End If
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' Focus is given once the dialog is shown, because a control that is not yet visible
        ' cannot take focus.
        txtPassword.SelectAll()
        txtPassword.Focus()
    End Sub
End Class
End Namespace

' Shows the About dialog. OnLoad fills the labels from config and language data, stacks them
' beside the vertically centred logo, fixes the width and centres the dialog horizontally over the
' form given to the constructor.
Imports Zenvitor.CommUtilities

Namespace PDFConverter
Public Class frmAbout

    ''' <summary>
    ''' Set in the constructor and read in OnLoad for horizontal centring, so it must not be
    ''' Nothing.
    ''' </summary>
    Private m_container As Form = Nothing
    Public Sub New(ContainerWindow As Form)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = Fonts.Font12
        Me.m_container = ContainerWindow

    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)

        MyBase.OnLoad(e)

        ' Only the height of this scaled size is kept; the width is recomputed from the laid-out
        ' labels.
        Dim scaledSize = DpiHelper.GetScaledSize(New Size(620, 260))
        Me.Size = scaledSize
        Me.Icon = My.Resources.icon

        Me.Text = Lang.Get("About", False, False)

        Me.lblTitle.Text = Config.AppInfo.Name
        Me.lblTitle.Font = Fonts.Font16Bold

        Me.lblVersion.Text = Config.AppVersion
        Me.lblCopyright.Text = CommProduct.GetCopyright(Config.AppLanguage)

        Me.llUrl.Text = Config.AppInfo.ProductUrl

        Me.picLogo.Top = CInt((Me.ClientSize.Height - Me.picLogo.Height) / 2)

        If DpiHelper.Scaled Then

            Me.lblTitle.Top = Me.picLogo.Top + DpiHelper.GetScaledValue(Config.MarginWindow, DpiHelper.ScaleXY.Y)
            ' Labels stack upward from the link, so each Top depends on the one set before it.
            Me.llUrl.Top = Me.picLogo.Bottom - Me.llUrl.Height - DpiHelper.GetScaledValue(Config.MarginControl, DpiHelper.ScaleXY.Y)
            Me.lblCopyright.Top = Me.llUrl.Top - Me.lblCopyright.Height - DpiHelper.GetScaledValue(Config.MarginControl, DpiHelper.ScaleXY.Y)
            Me.lblVersion.Top = Me.lblCopyright.Top - Me.lblVersion.Height - DpiHelper.GetScaledValue(Config.MarginControl, DpiHelper.ScaleXY.Y)

        Else

            Me.lblTitle.Top = Me.picLogo.Top + DpiHelper.GetScaledValue(Config.MarginWindow, DpiHelper.ScaleXY.Y) * 2
            Me.llUrl.Top = Me.picLogo.Bottom - Me.llUrl.Height - DpiHelper.GetScaledValue(Config.MarginWindow, DpiHelper.ScaleXY.Y) * 2
            Me.lblCopyright.Top = Me.llUrl.Top - Me.lblCopyright.Height - DpiHelper.GetScaledValue(Config.MarginWindow, DpiHelper.ScaleXY.Y)
            Me.lblVersion.Top = Me.lblCopyright.Top - Me.lblVersion.Height - DpiHelper.GetScaledValue(Config.MarginWindow, DpiHelper.ScaleXY.Y)

        End If

        Dim formWidth = Me.lblCopyright.Right + Me.picLogo.Left + (Me.Width - Me.ClientSize.Width)
        Me.Size = New Size(formWidth, Me.Height)
        ' Equal minimum and maximum sizes stop resizing.
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size

        ' Only Left is centred; Top is left unchanged.
        Me.Left = CInt(Me.m_container.Left + (Me.m_container.Width - Me.Width) / 2)

    End Sub

    Private Sub llUrl_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llUrl.LinkClicked
        Utils.OpenFile(Me.llUrl.Text)
    End Sub

End Class
End Namespace

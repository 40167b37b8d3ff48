' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' Plain stand-ins for the maker's update, feedback, sign-in and licence services: no server is asked,
' every licence check is refused, and each shows a plain dialog where the program asks for one.

Imports System.IO

Namespace Zenvitor.CommUtilities
''' <summary>
''' The one dialog the stand-ins below show: a plain modal Form (Text = the title, a Label with the
''' message, an OK button as AcceptButton), so that a test finds it in Application.OpenForms.
''' </summary>
Friend Class PlainDialog
    Public Shared Sub Show(title As String, message As String, Optional topMost As Boolean = False)
        Using form As New Form With {.Text = title, .FormBorderStyle = FormBorderStyle.FixedDialog,
                                     .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False,
                                     .StartPosition = FormStartPosition.CenterScreen, .TopMost = topMost}
            Dim margin = DpiHelper.GetScaledValue(12, DpiHelper.ScaleXY.X)
            Dim label As New Label With {.Text = message, .AutoSize = True, .Location = New Point(margin, margin),
                                         .MaximumSize = New Size(DpiHelper.GetScaledValue(460, DpiHelper.ScaleXY.X), 0)}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            form.Controls.Add(label)
            form.Controls.Add(ok)
            Dim textSize = label.GetPreferredSize(label.MaximumSize)
            Dim width = Math.Max(textSize.Width, DpiHelper.GetScaledValue(240, DpiHelper.ScaleXY.X)) + margin * 2
            ok.Location = New Point(width - margin - ok.Width, margin * 2 + textSize.Height)
            form.ClientSize = New Size(width, ok.Bottom + margin)
            form.AcceptButton = ok
            form.ShowDialog()
        End Using
    End Sub
End Class

''' <summary>
''' Stand-in for the maker's update service, which is not rebuilt: there is no update server here.
''' </summary>
Public Class Updater
    Public Shared Sub Check()
        PlainDialog.Show("Check for Updates", String.Format("There is no update server here, so no update can be looked for.{0}Installed: {1} {2}",
                                                            Environment.NewLine, CommInfo.AppInfo.Name, CommInfo.AppInfo.Version))
    End Sub

    ''' <summary>The check at start: nothing to ask, nothing shown.</summary>
    Public Shared Sub CheckSilent()
    End Sub
End Class

''' <summary>
''' Stand-in for the maker's feedback service, which is not rebuilt: there is no feedback server
''' here, so SubmitFeedback shows what it would send (the contact and the log files) and sends nothing.
''' </summary>
Public Class Feedback
    Private Shared ReadOnly m_files As New List(Of String)

    Public Shared Property ContactEmail As String = ""

    ''' <summary>Adds a log file to send (once); flag is accepted and not used.</summary>
    Public Shared Sub AddLogFile(file As String, flag As Boolean)
        If Not String.IsNullOrEmpty(file) AndAlso Not m_files.Contains(file) Then m_files.Add(file)
    End Sub

    Public Shared Sub SubmitFeedback()
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("There is no feedback server here, so nothing is sent. It would send:")
        sb.AppendLine("Contact: " & If(String.IsNullOrEmpty(ContactEmail), "(none)", ContactEmail))
        sb.AppendLine("Log files:")
        For Each file In m_files
            sb.AppendLine(String.Format("- {0} ({1})", file, If(IO.File.Exists(file), New FileInfo(file).Length & " bytes", "missing")))
        Next
        m_files.Clear()
        PlainDialog.Show("Feedback", sb.ToString())
    End Sub
End Class
End Namespace

Namespace Zenvitor.CommUtilities.Passport
''' <summary>
''' Stand-in for the maker's sign-in service (accounts, paid licences, messages), which is not
''' rebuilt. Nobody is signed in and there is no paid licence: IsExpired is always True. The Display
''' calls show a plain dialog.
''' </summary>
Public Class Passport
    Public Shared ReadOnly Property Instance As New Passport

    Public ReadOnly Property IsExpired As Boolean = True

    Public ReadOnly Property UserEmail As String = ""

    Public Function ToDictory2() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"is_login", False}, {"is_expired", IsExpired}, {"email", UserEmail}}
    End Function

    Public Sub DisplayPassportAccount(Optional page As enumPassportAccountInitWebPage = enumPassportAccountInitWebPage.Login)
        PlainDialog.Show("Account", String.Format("There is no account service here, so the {0} page cannot be shown.", page.ToString().ToLower()))
    End Sub

    Public Sub DisplayPassportMessage()
        PlainDialog.Show("Messages", "There is no account service here, so there are no messages.")
    End Sub

    Public Sub DisplayPassportTrialReminder(limits As List(Of String), benefits As List(Of String), topmost As Boolean)
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("This copy has no paid licence.")
        sb.AppendLine("Trial limits:")
        For Each item In If(limits, New List(Of String))
            sb.AppendLine("- " & item)
        Next
        sb.AppendLine("With a licence:")
        For Each item In If(benefits, New List(Of String))
            sb.AppendLine("- " & item)
        Next
        PlainDialog.Show("Trial", sb.ToString(), topmost)
    End Sub
End Class
End Namespace

Namespace Zenvitor.CommUtilities.Unlimited
''' <summary>
''' Stand-in for the maker's licence server, which is not rebuilt: every check is refused, and the
''' program is never launched by it.
''' </summary>
Public Class Unlimited
    Public Shared Function AuthorizeCheck(showUI As Boolean, owner As Object) As Boolean
        Return False
    End Function

    Public Shared ReadOnly Property LaunchedByUnlimited As Boolean = False

    Public Shared ReadOnly Property AuthorizedAppLanguage As String = "English"
End Class
End Namespace

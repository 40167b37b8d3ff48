Namespace My
''' <summary>
''' The start: the converter's window, or the browser window when the first argument is QuabeDor.
''' </summary>
Partial Friend Class MyApplication
    Protected Overrides Sub OnCreateMainForm()
        If CommandLineArgs.Count > 0 AndAlso CommandLineArgs(0) = "QuabeDor" Then
            MainForm = New Global.QuabeDor.frmMain()
        Else
            MainForm = New Global.PDFConverter.frmMain()
        End If
    End Sub
End Class
End Namespace

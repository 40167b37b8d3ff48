Namespace QuabeDor
''' <summary>
''' The type of frmMain's m_startup_window; nothing shows it.
''' </summary>
Public Class frmStartup
    Inherits Form
End Class
End Namespace

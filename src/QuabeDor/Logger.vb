' Creates one shared log for Config.LogFile and the app version on first use, calling Check when
' created.
Imports Zenvitor.CommUtilities

Namespace QuabeDor
Public Class Logger
    Public Shared ReadOnly Property Log As Log
        Get
            If m_log Is Nothing Then
                m_log = New Log(Config.LogFile, Config.AppVersion)
                m_log.Check()
            End If
            Return m_log
        End Get
    End Property

    Private Shared m_log As Log = Nothing
End Class
End Namespace

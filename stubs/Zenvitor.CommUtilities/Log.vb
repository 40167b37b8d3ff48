' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' A real log: lines appended to a text file.

Imports System.IO

Namespace Zenvitor.CommUtilities
''' <summary>
''' A plain text log: one line per entry, "time [I|E] text". Writes are serialised across threads,
''' and a failure to write is dropped, never thrown.
''' </summary>
Public Class Log
    Private Shared ReadOnly m_lock As New Object
    Private ReadOnly m_file As String
    Private ReadOnly m_version As String

    ''' <summary>This library's own log, Config.CommUtilitiesLogFile.</summary>
    Friend Shared ReadOnly Property Library As New Log(Config.CommUtilitiesLogFile, GetType(Log).Assembly.GetName().Version.ToString())

    Public Sub New(file As String, version As String)
        m_file = file
        m_version = version
    End Sub

    ''' <summary>Starts a session: writes a line with the version (creating the folder and file as needed).</summary>
    Public Sub Check()
        Write("I", String.Format("Started, version {0}, {1}", m_version, Environment.OSVersion))
    End Sub

    Public Sub i(message As String)
        Write("I", message)
    End Sub

    Public Sub e(ex As Exception)
        Write("E", If(ex Is Nothing, "(no exception)", ex.ToString()))
    End Sub

    Private Sub Write(level As String, text As String)
        SyncLock m_lock
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(m_file)))
                File.AppendAllText(m_file, String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}{3}", DateTime.Now, level, text, Environment.NewLine))
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub
End Class
End Namespace

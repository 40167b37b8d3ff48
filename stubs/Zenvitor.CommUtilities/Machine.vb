' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' This machine's id, and the window-dragging calls that Windows gives and X11 does not (they do nothing).

Namespace Zenvitor.CommUtilities
Public Class HardwareInfo
    ''' <summary>An id for this machine: MD5 of its name, OS and processor count.</summary>
    Public Shared Function FingerPrint() As String
        Return Utils.MD5(Environment.MachineName & Environment.OSVersion.ToString() & Environment.ProcessorCount)
    End Function
End Class

''' <summary>
''' The Windows calls the program makes to drag its borderless window. There is no Windows here
''' (Mono on X11), so both are plain no-ops and the window is not dragged this way.
''' </summary>
Public Class Win32
    Public Shared Function ReleaseCapture() As Boolean
        Return False
    End Function

    Public Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As Integer, lParam As Integer) As IntPtr
        Return IntPtr.Zero
    End Function
End Class
End Namespace

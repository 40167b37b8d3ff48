' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' Where the app's INI file and logs are kept (~/.config/<product>/) and the spacing of its windows.

Imports System.IO

Namespace Zenvitor.CommUtilities
''' <summary>
''' Where the app keeps its files, and the layout margins. The app's own Config inherits this.
''' Files live under the user's config folder (ApplicationData, ~/.config under Mono), in a folder
''' named after the product of the running program.
''' </summary>
Public Class Config

    Private Shared ReadOnly Property AppDataDir As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName)
        End Get
    End Property

    ''' <summary>The app's INI file: &lt;config folder&gt;/&lt;product&gt;/config.ini.</summary>
    Public Shared ReadOnly Property AppConfigFile As String
        Get
            Return Path.Combine(AppDataDir, "config.ini")
        End Get
    End Property

    Public Shared ReadOnly Property UserAppLogDir As String
        Get
            Return Path.Combine(AppDataDir, "logs")
        End Get
    End Property

    Public Shared ReadOnly Property MyDocuments As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End Get
    End Property

    ''' <summary>This library's own log (failures it met), beside the app's log.</summary>
    Public Shared ReadOnly Property CommUtilitiesLogFile As String
        Get
            Return Path.Combine(UserAppLogDir, "CommUtilities.log")
        End Get
    End Property

    Public Shared ReadOnly Property AppTempDir As String
        Get
            Return Path.Combine(Path.GetTempPath(), Application.ProductName)
        End Get
    End Property

    ''' <summary>Space between a window's edge and its controls, in scaled pixels.</summary>
    Public Shared ReadOnly Property MarginWindow As Integer
        Get
            Return DpiHelper.GetScaledValue(10, DpiHelper.ScaleXY.X)
        End Get
    End Property

    ''' <summary>Space between two controls, in scaled pixels.</summary>
    Public Shared ReadOnly Property MarginControl As Integer
        Get
            Return DpiHelper.GetScaledValue(5, DpiHelper.ScaleXY.X)
        End Get
    End Property
End Class
End Namespace

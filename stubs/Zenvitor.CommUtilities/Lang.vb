' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' The interface texts, in English only.

Namespace Zenvitor.CommUtilities
''' <summary>
''' The interface texts. This build has one language, English: every key the program uses has its
''' English text here, and a key that is missing gives the key itself.
''' </summary>
Public Class Lang

    Private Shared ReadOnly m_english As New Dictionary(Of String, String) From {
        {"About", "About"},
        {"AddFiles", "Add Files"},
        {"Adding", "Adding"},
        {"Benefits3", "Convert every page of your PDF files"},
        {"Benefits4", "Convert and merge without any page limit"},
        {"Cancel", "Cancel"},
        {"CheckUpdate", "Check for Updates"},
        {"ClearTask", "Clear List"},
        {"ConvertFromPdf", "Convert from PDF"},
        {"ConvertToPdf", "Convert to PDF"},
        {"Converting", "Converting"},
        {"DragFiles", "Drag files here"},
        {"Exit", "Exit"},
        {"Feedback", "Feedback"},
        {"FinishedTips", "Finished: {0} file(s) converted."},
        {"Help", "Help"},
        {"Jobs", "Jobs"},
        {"Language", "Language"},
        {"LimitsPdf1", "The trial converts only the first 5 pages of each PDF."},
        {"MenuFile", "File"},
        {"MergeFinishedTips", "Finished: {0} file(s) merged."},
        {"MergePdf", "Merge PDF"},
        {"OpenFolder", "Open Folder"},
        {"OutputDir", "Output Folder"},
        {"OutputFormat", "Output Format"},
        {"SelectFolder", "Select the output folder"},
        {"StartConvert", "Convert"},
        {"Support", "Technical Support"}
    }

    ''' <summary>The languages on offer: English only.</summary>
    Public Shared ReadOnly Property LangInfos As New List(Of LangInfo) From {
        New LangInfo With {.DisplayName = "English", .LanguageName = "English"}
    }

    ''' <summary>The language chosen by the app; texts stay English whatever it is.</summary>
    Public Shared Property CurrentLanguageName As String = "English"

    ''' <summary>
    ''' Accepts the five arguments the program passes (folder, flag, resources, default language,
    ''' callback); none is used, since the English table is built in.
    ''' </summary>
    Public Shared Sub Init(folder As String, flag As Boolean, resources As Object, defaultLanguage As String, callback As Object)
    End Sub

    ''' <summary>The text for the key; the two flags are accepted and not used.</summary>
    Public Shared Function [Get](key As String, flag1 As Boolean, flag2 As Boolean) As String
        Return GetComm(key)
    End Function

    ''' <summary>The text for the key, or the key itself when there is none.</summary>
    Public Shared Function GetComm(key As String) As String
        Dim text As String = Nothing
        If key IsNot Nothing AndAlso m_english.TryGetValue(key, text) Then Return text
        Return key
    End Function
End Class

Public Class LangInfo
    Public Property DisplayName As String
    Public Property LanguageName As String
    ''' <summary>Menu pictures; Nothing here (no flags are drawn).</summary>
    Public Property Image As Image
    Public Property Image2x As Image
End Class
End Namespace

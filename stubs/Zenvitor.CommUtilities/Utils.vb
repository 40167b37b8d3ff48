' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' Helpers done for real: files and folders, opening a file with xdg-open, hashes, JSON (Newtonsoft.Json), INI files.

Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Zenvitor.CommUtilities
Public Class Utils

    ''' <summary>
    ''' Opens a file, folder or address with the desktop's opener (xdg-open). Failures are logged to
    ''' Config.CommUtilitiesLogFile, never thrown.
    ''' </summary>
    Public Shared Sub OpenFile(path As String)
        If String.IsNullOrEmpty(path) Then Return
        Try
            Dim info As New ProcessStartInfo("xdg-open", """" & path.Replace("""", "\""") & """") With {.UseShellExecute = False}
            Process.Start(info)?.Dispose()
        Catch ex As Exception
            Log.Library.e(ex)
        End Try
    End Sub

    ''' <summary>Deletes the folder and all it holds; does nothing when it is missing or cannot be deleted.</summary>
    Public Shared Sub DeleteDirectory(dir As String)
        Try
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Catch ex As Exception
            Log.Library.e(ex)
        End Try
    End Sub

    ''' <summary>Creates the folder (and its parents) when missing; never throws.</summary>
    Public Shared Sub CreateDirectory(dir As String)
        Try
            If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
        Catch ex As Exception
            Log.Library.e(ex)
        End Try
    End Sub

    ''' <summary>Top-left point that centres something of this size in the rectangle.</summary>
    Public Shared Function GetCenterLocationInRectangle(size As Size, rect As Rectangle) As Point
        Return New Point(rect.X + (rect.Width - size.Width) \ 2, rect.Y + (rect.Height - size.Height) \ 2)
    End Function

    ''' <summary>True when the array holds the value (exact match); False for a Nothing array.</summary>
    Public Shared Function InArray(value As String, array As String()) As Boolean
        Return array IsNot Nothing AndAlso array.Contains(value)
    End Function

    ''' <summary>Unix time in seconds.</summary>
    Public Shared Function GetTimestamp() As Long
        Return DateTimeOffset.UtcNow.ToUnixTimeSeconds()
    End Function

    ''' <summary>Milliseconds from 1970-01-01 UTC to the time (a local time is taken as local).</summary>
    Public Shared Function GetTotalMilliseconds(time As DateTime) As Long
        Return New DateTimeOffset(time.ToUniversalTime()).ToUnixTimeMilliseconds()
    End Function

    ''' <summary>MD5 of the UTF-8 text as upper-case hex: 32 characters, or the middle 16 when length is 16.</summary>
    Public Shared Function MD5(s As String, Optional length As Integer = 32) As String
        Using md = System.Security.Cryptography.MD5.Create()
            Dim hash = md.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(s, "")))
            Dim hex = BitConverter.ToString(hash).Replace("-", "")
            Return If(length = 16, hex.Substring(8, 16), hex)
        End Using
    End Function

    ''' <summary>The version number in a text such as "V1.2.3" ("1.2.3"), or "" when there is none.</summary>
    Public Shared Function GetVer(v As String) As String
        Return Regex.Match(If(v, ""), "\d+(\.\d+)*").Value
    End Function

    ''' <summary>The file version of an executable or library, or "" when it cannot be read.</summary>
    Public Shared Function GetFileVersion(path As String) As String
        Try
            Dim v = FileVersionInfo.GetVersionInfo(path).FileVersion
            If String.IsNullOrEmpty(v) Then v = Reflection.AssemblyName.GetAssemblyName(path).Version.ToString()
            Return v
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>"WxH" (e.g. "1000x700") as a Size; Size.Empty when it cannot be read.</summary>
    Public Shared Function ParseWindowSize(s As String) As Size
        Dim parts = If(s, "").ToLowerInvariant().Split("x"c)
        Dim w, h As Integer
        If parts.Length = 2 AndAlso Integer.TryParse(parts(0).Trim(), w) AndAlso Integer.TryParse(parts(1).Trim(), h) _
            AndAlso w > 0 AndAlso h > 0 Then
            Return New Size(w, h)
        End If
        Return Size.Empty
    End Function

    ''' <summary>
    ''' Parses JSON text; Nothing when it is not JSON. Date-like strings stay strings.
    ''' </summary>
    Public Shared Function ParseJson(s As String) As JToken
        Try
            Using reader As New JsonTextReader(New StringReader(s)) With {.DateParseHandling = DateParseHandling.None}
                Return JToken.ReadFrom(reader)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The value under key in a JSON object: a plain .NET value (String, Long, Double, Boolean) for a
    ''' JSON value, the JObject/JArray itself for an object or array. The default when obj is not a
    ''' JSON object, the key is missing or its value is null.
    ''' </summary>
    Public Shared Function GetJsonValueFromKey(obj As Object, key As String, Optional defaultValue As Object = Nothing) As Object
        Dim jobj = TryCast(obj, JObject)
        If jobj Is Nothing OrElse key Is Nothing Then Return defaultValue
        Dim token = jobj(key)
        If token Is Nothing OrElse token.Type = JTokenType.Null Then Return defaultValue
        If TypeOf token Is JValue Then Return DirectCast(token, JValue).Value
        Return token
    End Function

    ''' <summary>
    ''' Plain INI files: "[section]" lines and "key=value" lines; section and key names compare
    ''' without case. Reads and writes are serialised within the process.
    ''' </summary>
    Public Class INI
        Private Shared ReadOnly m_lock As New Object

        ''' <summary>The value, trimmed; the default when the file, section or key is missing.</summary>
        Public Shared Function GetINI(section As String, key As String, defaultValue As String, file As String) As String
            SyncLock m_lock
                Try
                    If String.IsNullOrEmpty(key) OrElse Not IO.File.Exists(file) Then Return defaultValue
                    Dim lines = IO.File.ReadAllLines(file)
                    Dim i = Find(lines, section, key)
                    If i < 0 Then Return defaultValue
                    Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
                Catch ex As Exception
                    Log.Library.e(ex)
                    Return defaultValue
                End Try
            End SyncLock
        End Function

        ''' <summary>Writes key=value into the section, creating folder, file and section as needed. 1 on success, 0 on failure.</summary>
        Public Shared Function WriteINI(section As String, key As String, value As String, file As String) As Long
            SyncLock m_lock
                Try
                    If String.IsNullOrEmpty(section) OrElse String.IsNullOrEmpty(key) Then Return 0
                    Dim lines As New List(Of String)
                    If IO.File.Exists(file) Then
                        lines.AddRange(IO.File.ReadAllLines(file))
                    Else
                        Utils.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
                    End If
                    Dim entry = key & "=" & value
                    Dim i = Find(lines, section, key)
                    If i >= 0 Then
                        lines(i) = entry
                    Else
                        Dim s = Find(lines, section, Nothing)
                        If s < 0 Then
                            lines.Add("[" & section & "]")
                            lines.Add(entry)
                        Else
                            ' After the last non-blank line of the section.
                            Dim last = s
                            For j = s + 1 To lines.Count - 1
                                If IsSectionLine(lines(j)) Then Exit For
                                If lines(j).Trim() <> "" Then last = j
                            Next
                            lines.Insert(last + 1, entry)
                        End If
                    End If
                    IO.File.WriteAllLines(file, lines)
                    Return 1
                Catch ex As Exception
                    Log.Library.e(ex)
                    Return 0
                End Try
            End SyncLock
        End Function

        Private Shared Function IsSectionLine(line As String) As Boolean
            Dim t = line.Trim()
            Return t.StartsWith("[") AndAlso t.EndsWith("]")
        End Function

        ''' <summary>Index of the key's line in the section (of the section's own line when key is Nothing), or -1.</summary>
        Private Shared Function Find(lines As IList(Of String), section As String, key As String) As Integer
            Dim inSection = False
            For i = 0 To lines.Count - 1
                Dim t = lines(i).Trim()
                If IsSectionLine(t) Then
                    inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                    If inSection AndAlso key Is Nothing Then Return i
                ElseIf inSection AndAlso key IsNot Nothing Then
                    Dim eq = t.IndexOf("="c)
                    If eq > 0 AndAlso String.Equals(t.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return i
                End If
            Next
            Return -1
        End Function
    End Class
End Class
End Namespace

' Keeps a shared registry of added files, grouped by a hash of name, size and last-modified stamp,
' and resolves file ids back to those entries. Adding a file records its metadata and then starts
' a background read of extra details; Get can restart that read with a password. IsChecking allows
' one read per entry at a time, and ExtraInfo stays Nothing while a read is pending.
Imports QuabeDor
Imports System.Text
Imports System.IO
Imports ZenvitorPDFUtils
Imports Zenvitor.CommUtilities
Imports ZenvitorPDFUtils.Processors

Namespace QuabeDor
Public Class FileManager

    ''' <summary>
    ''' Each hash maps to every entry added with it, so adding the same unchanged file twice keeps
    ''' both entries.
    ''' </summary>
    Private Shared m_dict As New Dictionary(Of String, List(Of FileInfo))

    Class FileInfo

        ''' <summary>
        ''' 标识文件信息正在获取, 目的是为了单线程获取文件信息, 防止同一个文件被多个线程读取, 导致卡顿.
        ''' </summary>
        Friend Property IsChecking As Boolean = False

        Public Property Size As Long = 0

        Public Property FullName As String = String.Empty

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property

        ''' <summary>
        ''' Fourteen digits, year to second, produced by GetLastModified.
        ''' </summary>
        Public Property LastModified As String

        Friend Property LastModifiedTime As DateTime = Nothing

        Public Property AddedAtTime As DateTime

        Public Property AddedAt As Long = 0

        Public Property ExtraInfo As Processors.FileInfo = Nothing

        Friend Property Password As String = String.Empty

        Public Property AddedBy As enumAddedBy = enumAddedBy.Dialog

        Private m_hash As String = String.Empty
        ''' <summary>
        ''' Computed on first read and cached, so FullName, Size and LastModified must be set before
        ''' anything reads it. For a.pdf of 1024 bytes, the hashed string is a.pdf1024 followed by
        ''' the stamp.
        ''' </summary>
        Public ReadOnly Property Hash As String
            Get
                If String.IsNullOrEmpty(m_hash) Then
                    Dim validString As String = String.Format("{0}{1}{2}", Name, Size, LastModified)
                    m_hash = Utils.MD5(validString)
                End If
                Return m_hash
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb = New StringBuilder
            sb.AppendLine(String.Format("FullName: {0}", FullName))
            sb.AppendLine(String.Format("Size: {0}", Size))
            sb.AppendLine(String.Format("LastModified: {0}", LastModified))
            sb.AppendLine(String.Format("AddedAt: {0}", AddedAt))
            sb.AppendLine(String.Format("AddedBy: {0}", AddedBy.ToString))
            sb.AppendLine(String.Format("Hash: {0}", Hash))
            Return sb.ToString
        End Function

        Public Function ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object) From {
                {"full_name", FullName},
                {"size", Size},
                {"last_modified", LastModified},
                {"last_modified_time", LastModifiedTime},
                {"added_at", AddedAt},
                {"added_at_time", AddedAtTime},
                {"added_by", AddedBy},
                {"added_by_desc", AddedBy.ToString},
                {"hash", Hash}
            }
            ' The extra_info key is always present, holding Nothing until the background read
            ' finishes.
            If ExtraInfo IsNot Nothing Then
                dict.Add("extra_info", ExtraInfo.ToDictionary())
            Else
                dict.Add("extra_info", Nothing)
            End If
            Return dict
        End Function

    End Class

    Public Enum enumAddedBy
        ''' <summary>
        ''' 由弹出文件选择框添加
        ''' </summary>
        Dialog = 1
        ''' <summary>
        ''' 由拖拽操作添加
        ''' </summary>
        DragDrop = 2
    End Enum

    ''' <summary>
    ''' Reading Hash here fixes it for the entry, so the hashed fields must already be filled in.
    ''' </summary>
    Public Shared Sub Add(info As FileInfo)
        '文件信息加入字典
        If m_dict.ContainsKey(info.Hash) Then
            m_dict(info.Hash).Add(info)
        Else
            m_dict.Add(info.Hash, New List(Of FileInfo) From {info})
        End If
    End Sub

    Private Shared Function GetLastModified(modifiedDate As DateTime) As String
        Return modifiedDate.ToString("yyyyMMddHHmmss")
    End Function

    Public Shared Sub Add(file As String, addedBy As enumAddedBy)
        Try
            ' Kept as a DateTime and as milliseconds; Get compares the milliseconds against an
            ' id's range.
            Dim addTime = Now
            ' A missing file makes Length throw; the catch logs it and nothing is added.
            Dim info As IO.FileInfo = New IO.FileInfo(file)
            Dim newItem As New FileInfo With {
                    .FullName = file,
                    .Size = info.Length,
                    .LastModifiedTime = info.LastWriteTime,
                    .LastModified = GetLastModified(info.LastWriteTime),
                    .AddedAtTime = addTime,
                    .AddedAt = Utils.GetTotalMilliseconds(addTime),
                    .AddedBy = addedBy
                    }
            Add(newItem)
            '重新获取一下此文件的信息,用于对比密码是否正确
            GetFileExtraInfo(newItem, String.Empty)
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With an empty password, the read restarts unless one is running; with a password, it
    ''' restarts only when that password differs from the last one used.
    ''' </summary>
    Private Shared Sub GetFileExtraInfo(ByRef info As FileInfo, password As String)
        If info.IsChecking Then Return

        'password为空的时候获取一次就行
        If String.IsNullOrEmpty(password) OrElse (Not String.IsNullOrEmpty(password) AndAlso Not password = info.Password) Then
            info.IsChecking = True
            info.Password = password
            ' Cleared first, so readers see Nothing instead of stale details until the worker
            ' stores the new result.
            info.ExtraInfo = Nothing
            Dim worker As New System.ComponentModel.BackgroundWorker
            AddHandler worker.DoWork, Sub(ss, ee)
                                          '开始检测 password IO.FileInfo 异步
                                          Dim target As FileInfo = CType(ee.Argument, FileInfo)
                                          target.ExtraInfo = Processors.FileInfo.GetInfo(target.FullName, target.Password)
                                          '标识文件信息正在获取中 结束
                                          target.IsChecking = False
                                      End Sub
            worker.RunWorkerAsync(info)
        End If
    End Sub

    ''' <summary>
    ''' 获取文件过滤器 All files (*.*)|*.* All Supported Files (*.txt,*.jpg)|*.txt;*.jpg
    ''' </summary>
    Public Shared Function GetFilter(acceptFilters As List(Of String)) As String
        ' With no extensions, only the all-files filter is returned; otherwise only the supported
        ' one, e.g. .pdf and .docx give All Supported Files (*.pdf,*.docx)|*.pdf;*.docx.
        Dim filter As String = "All files (*.*)|*.*"
        Try
            If acceptFilters IsNot Nothing AndAlso acceptFilters.Count > 0 Then
                Dim fList As New List(Of String)
                For Each acceptFilter As String In acceptFilters
                    fList.Add(String.Format("*{0}", acceptFilter))
                Next
                filter = String.Format("All Supported Files ({0})|{1}", String.Join(",", fList.ToArray), String.Join(";", fList.ToArray))
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
        Return filter
    End Function

    ''' <summary>
    ''' 获取文件信息
    ''' </summary>
    ''' <param name="id">FileId</param>
    Public Shared Function [Get](id As String, Optional password As String = "") As FileInfo
        Dim info As FileInfo = Nothing
        Try
            '275a0de4-001439808171002-1465561895PDF-1_4.pdf-C87F8E4A366C4D704D5A2D07EE4C7C05
            Dim fileElements As String() = id.Split("-")
            If fileElements.Count = 4 Then
                '1.to_sid
                Int32.Parse(fileElements(0))
                Dim minDate As Long = Long.Parse(fileElements(1))
                Dim maxDate As Long = Long.Parse(fileElements(2))
                Dim hash As String = fileElements(3)
                If m_dict.ContainsKey(hash) Then
                    Dim lst As List(Of FileInfo) = m_dict(hash)
                    ' A single entry is returned without checking the range or how it was added.
                    If lst.Count = 1 Then
                        info = lst(0)
                    Else
                        ' The loop does not stop early, so the last matching Dialog entry wins;
                        ' a DragDrop entry gives the first item only while nothing has matched.
                        For Each file In lst
                            If file.AddedBy = enumAddedBy.Dialog Then
                                ' For id 7-1000-2000-H, a Dialog entry added at 1500 matches; one
                                ' added at 2500 does not.
                                If file.AddedAt >= minDate AndAlso file.AddedAt <= maxDate Then
                                    info = file
                                End If
                            ElseIf info Is Nothing Then
                                info = lst(0)
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            Logger.Log.e(ex)
        End Try
        ' This returns before the restarted read ends, so with a new password ExtraInfo is Nothing
        ' here.
        If info IsNot Nothing AndAlso Not String.IsNullOrEmpty(password) Then
            '再检测一遍文件信息中是否有Password的信息 获取新的 带密码信息的文件信息(info)
            GetFileExtraInfo(info, password)
        End If
        Return info
    End Function

End Class
End Namespace

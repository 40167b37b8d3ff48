' Holds the application's shared settings. Most are read from and written to an INI configuration
' file through GetAppConf and SetAppConf, which also supply per-key defaults. Window sizes are
' multiplied by the shared DpiScale, so DpiScale should be set before sizes are read. Writing a
' language through SetAppConf raises OnLanguageChanged. UserAgent builds a signed identifier for
' API requests, and the purchase helpers map an app type to a short address.
Imports System.Drawing
Imports ZenvitorPDFUtils
Imports Zenvitor.CommUtilities

Namespace QuabeDor
Public Class Config

    Inherits Zenvitor.CommUtilities.Config

    ''' <summary>
    ''' Mixed into the hash in UserAgent, so changing it changes every signature produced.
    ''' </summary>
    Public Shared ReadOnly Property ApiEncryptKey As String = "YOUR_API_ENCRYPT_KEY"

    ''' <summary>
    ''' Raised by SetAppConf after any non-empty Language write, even when the value is unchanged or
    ''' the write failed.
    ''' </summary>
    Public Shared Event OnLanguageChanged(ByVal lang As String)

    ''' <summary>
    ''' 最小窗体大小
    ''' </summary>
    Public Shared ReadOnly Property MinimumSize As Size
        Get
            ' Scaled by DpiScale and rounded to whole pixels; at 1.25 this gives 1225 by 838,
            ' since 837.5 rounds to the even 838.
            Return New Size(980 * DpiScale, 670 * DpiScale)
        End Get
    End Property

    ''' <summary>
    ''' Stays 1.0 until set, so sizes read before that are unscaled.
    ''' </summary>
    Public Shared Property DpiScale As Single = 1.0F

    Public Shared ReadOnly Property IndexFile As String
        Get
            Return IO.Path.Combine(Application.StartupPath, "resources", "index.html")
        End Get
    End Property

    Public Shared ReadOnly Property AppID = CommProduct.enumProductID.BuildInPdfConverter
    Public Shared ReadOnly Property AppInfo As CommProduct.CommProductInfo
        Get
            ' Recomputed on every read, so each access rereads Language and AppType from the INI
            ' file.
            Return CommProduct.GetProductInfo(AppID, AppLanguage, AppType)
        End Get
    End Property

    ''' <summary>
    ''' Api User-Agent,用于统计Api请求次数,统计转换类型(pdf2word等等)
    ''' </summary>
    Public Shared ReadOnly Property UserAgent As String
        Get
            Dim os As String = "Windows"
            Dim osVersion As String = My.Computer.Info.OSVersion
            Dim appName As String = My.Application.Info.ProductName
            Dim appVersion As String = My.Application.Info.Version.ToString
            ' One timestamp feeds both the visible part and the signature, so they match; each
            ' read of UserAgent yields a new value.
            Dim timestamp As Long = Utils.GetTimestamp
            Dim agent As String = String.Format("{0}/{1}/{2}/{3}/{4}", _
                                                    appName, appVersion, os, osVersion, timestamp)
            Dim signature = Utils.MD5(os & osVersion & appName & appVersion & timestamp & ApiEncryptKey, 32)
            agent = String.Format("{0}/{1}", agent, signature)
            Return agent
        End Get
    End Property

    ''' <summary>
    ''' 购买卡券的短链接
    ''' </summary>
    Public Shared Function GetCouponPurchaseShortUrl() As String
        Dim url As String = "https://go.shortlinks.example/7caG7"
        Return url
    End Function

    Public Shared Function GetPurchaseShortUrl() As String
        ' Uses the app type from CommInfo, not this class's INI-backed AppType property.
        Dim apptype As String = CommInfo.AppInfo.AppType
        Dim shortUrl As String = String.Empty
        Dim items As New Dictionary(Of String, String)
        With items
            .Add("saas", "https://go.shortlinks.example/aC8a9")
            .Add("ads-gg", "https://go.shortlinks.example/L8p2p")
            .Add("ads-lightpdf", "https://go.shortlinks.example/7uN7f")
            .Add("ads-saas", "https://go.shortlinks.example/dE277")
            .Add("ads-360", "https://go.shortlinks.example/F59cS")
            .Add("ads-360-b", "https://go.shortlinks.example/oNh2v")
            .Add("ads-bd", "https://go.shortlinks.example/Krr3K")
            .Add("ads-bd-b", "https://go.shortlinks.example/nJ9eE")
            .Add("ads-sougou", "https://go.shortlinks.example/2bEc9")
            .Add("ads-sougou-b", "https://go.shortlinks.example/PW5Kw")
        End With
        If items.ContainsKey(apptype) Then
            shortUrl = items(apptype)
        End If
        ' Unknown types fall back to the order address cut to scheme, host and path, dropping
        ' port, query and fragment; New Uri throws if that address is not absolute.
        If String.IsNullOrEmpty(shortUrl) Then
            Dim uri As New Uri(CommInfo.UrlInfo.Order)
            shortUrl = String.Format("{0}://{1}{2}", uri.Scheme, uri.Host, uri.AbsolutePath)
        End If
        Return shortUrl
    End Function

    Public Shared ReadOnly Property LogFile As String
        Get
            Return IO.Path.Combine(UserAppLogDir, "PDFConverter.log")
        End Get
    End Property

    ''' <summary>
    ''' 输出目录
    ''' </summary>
    Public Shared ReadOnly Property OutputFolder As String
        Get
            Return GetAppConf("OutputFolder")
        End Get
    End Property

    ''' <summary>
    ''' 获取应用语言
    ''' </summary>
    Public Shared Property AppLanguage As String
        Get
            Return GetAppConf("Language")
        End Get
        Set(ByVal value As String)
            SetAppConf("Language", value)
        End Set
    End Property

    ''' <summary>
    ''' The value argument is the default given to the INI read; the per-key defaults below apply
    ''' only when the read still returns empty, and other keys come back as read.
    ''' </summary>
    Public Shared Function GetAppConf(key As String, Optional value As String = "", Optional Section As String = "Main") As String
        Dim v As String = Utils.INI.GetINI(Section, key, value, AppConfigFile)
        Select Case key
            Case "Language"
                If String.IsNullOrEmpty(v) Then
                    v = "English"
                End If
            Case "OutputFolder"
                If String.IsNullOrEmpty(v) Then
                    v = IO.Path.Combine(Config.MyDocuments, My.Application.Info.ProductName)
                End If
                ' Runs on every read, not only for the default, so a deleted output folder is
                ' recreated.
                Utils.CreateDirectory(v)
            Case "ConvertPriority"
                If String.IsNullOrEmpty(v) Then
                    v = "quality"
                End If
        End Select
        Return v
    End Function

    ''' <summary>
    ''' An empty OutputFolder is stored as the default path but not created here; returns True when
    ''' the INI write reports a non-zero result.
    ''' </summary>
    Public Shared Function SetAppConf(key As String, Optional value As String = "", Optional Section As String = "Main") As Boolean
        If key = "OutputFolder" AndAlso String.IsNullOrEmpty(value) Then
            value = IO.Path.Combine(Config.MyDocuments, My.Application.Info.ProductName)
        End If
        Dim r As Long = Utils.INI.WriteINI(Section, key, value, AppConfigFile)

        If key = "Language" AndAlso Not String.IsNullOrEmpty(value) Then
            RaiseEvent OnLanguageChanged(value)
        End If

        Return r <> 0
    End Function

    ''' <summary>
    ''' 获取APP类型
    ''' </summary>
    ''' <returns>
    ''' lightpdf  saas
    ''' ads-gg ads-saas ads-360 ads-360-b 
    ''' ads-bd ads-bd-b ads-sougou ads-sougou-b
    ''' </returns>
    Public Shared ReadOnly Property AppType As String
        Get
            ' Has no default, so an unset type comes back as the INI read gives it, possibly
            ' empty.
            Return GetAppConf("AppType")
        End Get
    End Property

    ''' <summary>
    ''' 转换优先级：质量(quality)/速度(speed)
    ''' </summary>
    Public Shared ReadOnly Property ConvertPriority As enumConvertPriority
        Get
            ' An empty setting becomes quality through GetAppConf; any other stored value yields
            ' speed.
            If GetAppConf("ConvertPriority") = "quality" Then
                Return enumConvertPriority.quality
            Else
                Return enumConvertPriority.speed
            End If
        End Get
    End Property
    ''' <summary>
    ''' 获取程序版本号
    ''' </summary>
    Public Shared ReadOnly Property AppVersion As String
        Get
            Dim v As String = GetAppConf("Version")
            ' The stored version is kept only when Utils.GetVer accepts it; otherwise the
            ' executable's file version is used with a V prefix.
            If String.IsNullOrEmpty(v) OrElse String.IsNullOrEmpty(Utils.GetVer(v)) Then
                v = "V" & Utils.GetFileVersion(Application.ExecutablePath)
            End If
            Return v
        End Get
    End Property

    ''' <summary>
    ''' API Token
    ''' </summary>
    Public Shared Property APIToken As String
        Get
            ' Kept in the User section; the skipped argument leaves the default empty.
            Return GetAppConf("Token", , "User")
        End Get
        Set(ByVal value As String)
            SetAppConf("Token", value, "User")
        End Set
    End Property

    Public Shared Property WindowSize As Size
        Get
            Dim s As Size = Utils.ParseWindowSize(GetAppConf("MainWindowSize"))
            ' An empty size is left unscaled, so callers can tell nothing was saved.
            If s <> Size.Empty Then
                s = New Size(s.Width * DpiScale, s.Height * DpiScale)
            End If
            Return s
        End Get
        Set(ByVal value As Size)
            ' Stored unscaled as given; since the getter scales, setting 1000 by 700 and reading
            ' at DpiScale 1.5 returns 1500 by 1050.
            SetAppConf("MainWindowSize", String.Format("{0}x{1}", value.Width, value.Height))
        End Set
    End Property
End Class
End Namespace

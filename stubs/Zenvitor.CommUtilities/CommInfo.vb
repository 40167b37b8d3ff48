' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' The product's name and addresses, and the app, window and address info the program hands in.

Imports System.Globalization

Namespace Zenvitor.CommUtilities
Public Enum enumAppActivateType
    Free
    Pro
    UsePassportAndOrder
End Enum

Public Enum enumPassportAccountInitWebPage
    Login
    Register
End Enum

''' <summary>The products this library knows: one, the PDF converter, with its addresses.</summary>
Public Class CommProduct
    Public Enum enumProductID
        BuildInPdfConverter = 1
    End Enum

    Public Class CommProductInfo
        Public Property ID As enumProductID
        Public Property Name As String
        Public Property ProductUrl As String
        Public Property StoreUrl As String
        Public Property ForumUrl As String
        Public Property FAQUrl As String
        Public Property SupportUrl As String
    End Class

    ''' <summary>The product's name and addresses; the same for every language and app type.</summary>
    Public Shared Function GetProductInfo(id As enumProductID, lang As String, type As String) As CommProductInfo
        Const home As String = "https://www.example.com/pdf-converter/"
        Return New CommProductInfo With {
            .ID = id,
            .Name = "PDF Converter",
            .ProductUrl = home,
            .StoreUrl = home & "buy",
            .ForumUrl = home & "forum",
            .FAQUrl = home & "faq",
            .SupportUrl = home & "support"
        }
    End Function

    Public Shared Function GetCopyright(lang As String) As String
        Return String.Format("Copyright (c) {0} PDF Converter. All rights reserved.", DateTime.Now.Year)
    End Function
End Class

''' <summary>
''' What the program tells the library about itself: its window, its details and its addresses.
''' Never Nothing: before Init and after Dispose they are empty.
''' </summary>
Public Class CommInfo
    Public Shared Property WindowInfo As New CommWindowInfo
    Public Shared Property AppInfo As New CommAppInfo
    Public Shared Property UrlInfo As New CommUrlInfo

    Public Shared Sub Init(window As CommWindowInfo, app As CommAppInfo, url As CommUrlInfo)
        WindowInfo = window
        AppInfo = app
        UrlInfo = url
    End Sub

    Public Shared Sub Dispose()
        WindowInfo = New CommWindowInfo
        AppInfo = New CommAppInfo
        UrlInfo = New CommUrlInfo
    End Sub
End Class

Public Class CommAppInfo
    Public Property AppID As CommProduct.enumProductID = CommProduct.enumProductID.BuildInPdfConverter
    Public Property AppType As String = ""
    Public Property Version As String = ""
    ''' <summary>The language's English name, e.g. "English".</summary>
    Public Property Language As String = "English"
    Public Property ActivateType As enumAppActivateType = enumAppActivateType.Free
    Public Property UpdateVIPStatusInside As Boolean

    ''' <summary>The product's name, from CommProduct.</summary>
    Public ReadOnly Property Name As String
        Get
            Return CommProduct.GetProductInfo(AppID, Language, AppType).Name
        End Get
    End Property

    ''' <summary>The two-letter code of Language ("en" for English); "en" when it is not known.</summary>
    Public ReadOnly Property LanguageCode As String
        Get
            Dim culture = CultureInfo.GetCultures(CultureTypes.NeutralCultures).FirstOrDefault(
                Function(c) String.Equals(c.EnglishName, Language, StringComparison.OrdinalIgnoreCase))
            Return If(culture Is Nothing, "en", culture.TwoLetterISOLanguageName)
        End Get
    End Property

    Public Function ToDictionary() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"app_id", AppID.ToString()},
            {"app_type", AppType},
            {"name", Name},
            {"version", Version},
            {"language", Language},
            {"language_code", LanguageCode},
            {"activate_type", ActivateType.ToString()},
            {"update_vip_status_inside", UpdateVIPStatusInside}
        }
    End Function
End Class

Public Class CommUrlInfo
    Public Property Home As String = ""
    Public Property Order As String = ""
    Public Property Renew As String = ""
    Public Property Forum As String = ""
    Public Property FAQ As String = ""
    Public Property Support As String = ""

    ''' <summary>The addresses by name; empty ones are left out unless includeEmpty.</summary>
    Public Function ToDictionary(includeEmpty As Boolean) As Dictionary(Of String, String)
        Dim all As New Dictionary(Of String, String) From {
            {"home", Home}, {"order", Order}, {"renew", Renew}, {"forum", Forum}, {"faq", FAQ}, {"support", Support}
        }
        Return all.Where(Function(p) includeEmpty OrElse Not String.IsNullOrEmpty(p.Value)).ToDictionary(Function(p) p.Key, Function(p) p.Value)
    End Function
End Class

Public Class CommWindowInfo
    Public Property Handle As IntPtr = IntPtr.Zero
    Public Property Icon As Icon

    ''' <summary>
    ''' The screen bounds of the window whose handle this holds; the primary screen's working area
    ''' when no window of this program has that handle.
    ''' </summary>
    Public ReadOnly Property Rectangle As Rectangle
        Get
            Dim c = Control.FromHandle(Handle)
            If c Is Nothing Then Return Screen.PrimaryScreen.WorkingArea
            If c.Parent Is Nothing Then Return c.Bounds
            Return c.Parent.RectangleToScreen(c.Bounds)
        End Get
    End Property
End Class
End Namespace

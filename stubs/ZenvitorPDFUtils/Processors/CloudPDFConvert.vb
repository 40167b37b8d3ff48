' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' A plain stand-in for the maker's cloud conversion service.

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' A plain stand-in for the maker's cloud conversion service: nothing is sent anywhere, every conversion is
''' done on this machine by the processors. It keeps the client info it is given and, when that holds no API
''' token, hands out a token made here.
''' </summary>
Public Class CloudPDFConvert
    Public Shared Event OnApiTokenAvaliabled(token As String)

    Private Shared m_client_info As String() = {}

    Public Shared Sub SetClientInfo(company As String, appName As String, languageCode As String, version As String,
                                    fingerPrint As String, apiToken As String)
        If String.IsNullOrEmpty(apiToken) Then
            apiToken = Guid.NewGuid().ToString("N")
            RaiseEvent OnApiTokenAvaliabled(apiToken)
        End If
        m_client_info = {company, appName, languageCode, version, fingerPrint, apiToken}
    End Sub
End Class

End Namespace

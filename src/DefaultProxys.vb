''' <summary>
''' Reads the PC's own proxy setting: the system proxy for the HMRC addresses the form posts to.
''' </summary>
Public Class DefaultProxys

    Private Shared ReadOnly HMRCAddress As New Uri("https://transaction-engine.tax.service.gov.uk/submission")

    Public Shared Function GetProxyServerName() As String
        Dim proxyAddress As Uri = GetProxyAddress()
        If proxyAddress Is Nothing Then Return "No Proxy Specified"
        Return proxyAddress.Host
    End Function

    Public Shared Function GetProxyServerPort() As String
        Dim proxyAddress As Uri = GetProxyAddress()
        If proxyAddress Is Nothing Then Return "None"
        Return proxyAddress.Port.ToString()
    End Function

    ' Nothing when the PC sends the HMRC address directly.
    Private Shared Function GetProxyAddress() As Uri
        Dim systemProxy As System.Net.IWebProxy = System.Net.WebRequest.GetSystemWebProxy()
        If systemProxy.IsBypassed(HMRCAddress) Then Return Nothing
        Return systemProxy.GetProxy(HMRCAddress)
    End Function

End Class

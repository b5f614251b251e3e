Imports System.Net
Imports NUnit.Framework

Public Class WebUtil
    ''' <summary>
    ''' timeout is in milliseconds. The body is always decoded as ASCII, whatever charset the
    ''' server sends. Only WebException is wrapped with the URL; other exceptions pass through
    ''' unchanged.
    ''' </summary>
    Public Shared Function GetHTTPPage(ByVal url As String, Optional ByVal timeout As Integer = 30000) As String
        Dim req As HttpWebRequest
        ' Both start as Nothing so the Finally block can tell which of them were opened before a
        ' failure.
        Dim resp As HttpWebResponse = Nothing
        Dim str As IO.StreamReader = Nothing
        Try
            req = CType(WebRequest.Create(url), HttpWebRequest)
            req.Timeout = timeout
            ' The request's current proxy is cast to WebProxy and replaced by whatever ProxyUtil
            ' returns.
            req.Proxy = ProxyUtil.SetProxy(CType(req.Proxy, WebProxy))
            resp = CType(req.GetResponse, HttpWebResponse)
            str = New System.IO.StreamReader(resp.GetResponseStream, System.Text.Encoding.ASCII)
            ' The Finally block still runs after ReadToEnd has produced the return value, closing
            ' the reader before the response.
            Return str.ReadToEnd
        Catch ex As WebException
            ' An error response carries its own open stream, so it is closed here before the
            ' wrapped exception is thrown.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            Throw New WebException("Error getting page " & url & ": " & ex.Message, ex)
        Finally
            If Not str Is Nothing Then
                str.Close()
            End If
            If Not resp Is Nothing Then
                resp.Close()
            End If
        End Try
    End Function

    Public Shared Function ExtractServerFromURL(ByVal URL As String) As String
        Dim idx As Integer = URL.IndexOf("/")
        If idx > 0 Then
            If idx + 1 < URL.Length AndAlso URL.Substring(idx + 1, 1) = "/" Then
                idx = URL.IndexOf("/", idx + 2)
                If idx < 0 Then Return URL
            End If
            Return URL.Substring(0, idx)
        Else
            Return URL
        End If
    End Function

    Public Shared Function GetHTTPHeader(ByVal url As String, ByVal header As String, Optional ByVal timeout As Integer = 30000) As String
        ' The Uri is built before the Try, so a malformed URL throws UriFormatException
        ' unwrapped.
        Dim Uri As New System.Uri(url)
        Dim req As WebRequest
        Dim resp As WebResponse = Nothing
        Try
            req = WebRequest.Create(Uri)
            req.Timeout = timeout
            ' set up proxy
            Dim replacementProxy As WebProxy = Nothing

            ' The default proxy is kept unless ProxyUtil supplies a replacement.
            replacementProxy = ProxyUtil.GetReplacementProxy
            ' The empty Then branch leaves the request on its default proxy.
            If replacementProxy Is Nothing Then
            Else
                req.Proxy = replacementProxy
            End If
            resp = req.GetResponse
            ' Returns Nothing when the response lacks the header.
            Return resp.Headers.Get(header)
        Catch ex As WebException
            ' As in GetHTTPPage, any error response is closed before it is wrapped.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            Throw New WebException("Error getting header " & header & " from " & url & ":" & ex.Message, ex)
        Finally
            If Not resp Is Nothing Then
                resp.Close()
            End If
        End Try
    End Function

#Region "Test Methods"

End Class

<TestFixture()> _
Public Class WebUtilTest

    <Test()> _
    Sub ExtractServerFromURL()
        Assert.AreEqual(WebUtil.ExtractServerFromURL("https://webservice1.provider.example/transcription-1.2/hello"), "https://webservice1.provider.example")
        Assert.AreEqual("webservice1.provider.example", WebUtil.ExtractServerFromURL("webservice1.provider.example/transcription-1.2/hello"))
    End Sub

    <Test()> _
    Sub GetHTTPPage()
        ' Needs live network access to the named host.
        Assert.IsTrue(WebUtil.GetHTTPPage("http://www.provider.example").Length > 0)
    End Sub

    <Test()> _
    Sub GetHTTPHeader()
        ' Needs a local web server whose response to this query carries a "service.url" header.
        Dim header As String = WebUtil.GetHTTPHeader("http://localhost/cluster/cluster.jsp?current.service=transcription-1.3", "service.url")
        Assert.IsTrue(header.EndsWith("/transcription-1.3/hello"))
    End Sub

    <Test(), ExpectedException(GetType(WebException))> _
    Sub ClusterNotAccessible()
        ' The timeout of -1 means the request never times out. The expected WebException must
        ' therefore come from the request failing on the host name, which GetHTTPPage rethrows
        ' with the URL.
        WebUtil.GetHTTPPage("http://thishost_does_not_exist", -1)
    End Sub

#End Region

End Class

' Checks ProxyUtil against the real proxy.ini path. With no file or no host, the caller's default
' proxy comes back unchanged. With a host and a port, a different proxy is built and then reused,
' and a host without a port throws. Each test writes only the entries it needs after setUp has
' deleted the file.
Imports System.Net
Imports NUnit.Framework

<TestFixture()> Public Class ProxyUtilTest

    ''' <summary>
    ''' Must name the same file ProxyUtil reads, built from the same folder and Config.AppPathName.
    ''' </summary>
    Dim proxyConfigFilename As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & Config.AppPathName & "\proxy.ini"

    <Test()> Public Sub ProxyFileDoesNotExist()
        Dim request As HttpWebRequest = WebRequest.Create("http://www.yahoo.com")
        Dim defaultProxy As WebProxy = request.Proxy

        Dim replacementProxy As WebProxy = SharedCode2.ProxyUtil.SetProxy(defaultProxy)

        Assert.AreSame(defaultProxy, replacementProxy)
    End Sub

    <Test()> Public Sub ProxyFileDoesExist()
        Dim proxyIni As IniFile = New IniFile(proxyConfigFilename)
        proxyIni.setIniParameter("Proxy", "proxyHost", "proxyhost")
        proxyIni.setIniParameter("Proxy", "proxyPort", "8080")

        Dim request As HttpWebRequest = WebRequest.Create("http://www.yahoo.com")
        Dim defaultProxy As WebProxy = request.Proxy

        Dim replacementProxy As WebProxy = SharedCode2.ProxyUtil.SetProxy(defaultProxy)

        Assert.IsFalse(defaultProxy.Equals(replacementProxy))

        Assert.AreEqual("http://proxyhost:8080/", replacementProxy.Address.AbsoluteUri)

        ' A second call must return the cached object rather than build a new one.
        Dim secondProxy As WebProxy = SharedCode2.ProxyUtil.SetProxy(defaultProxy)
        Assert.AreSame(replacementProxy, secondProxy)
    End Sub

    ''' <summary>
    ''' The exception is raised inside SetProxy, so the statements after that call do not run.
    ''' </summary>
    <Test(), ExpectedException(GetType(Exception))> Public Sub ProxyFileDoesExist_NoPort()
        Dim proxyIni As IniFile = New IniFile(proxyConfigFilename)
        proxyIni.setIniParameter("Proxy", "proxyHost", "proxyhost")

        Dim request As HttpWebRequest = WebRequest.Create("http://www.yahoo.com")
        Dim defaultProxy As WebProxy = request.Proxy

        Dim replacementProxy As WebProxy = SharedCode2.ProxyUtil.SetProxy(defaultProxy)

        Assert.IsFalse(defaultProxy.Equals(replacementProxy))

        Assert.AreEqual("http://proxyhost/", replacementProxy.Address.AbsoluteUri)

        Dim secondProxy As WebProxy = SharedCode2.ProxyUtil.SetProxy(defaultProxy)
        Assert.AreSame(replacementProxy, secondProxy)
    End Sub

    <Test()> Public Sub ProxyFileDoesExist_NoHost()
        Dim proxyIni As IniFile = New IniFile(proxyConfigFilename)
        proxyIni.setIniParameter("Proxy", "proxyPort", "8080")

        Dim request As HttpWebRequest = WebRequest.Create("http://www.yahoo.com")
        Dim defaultProxy As WebProxy = request.Proxy

        Dim replacementProxy As WebProxy = SharedCode2.ProxyUtil.SetProxy(defaultProxy)

        Assert.AreSame(defaultProxy, replacementProxy)
    End Sub

    <SetUp()> Public Sub setUp()
        ' ProxyUtil keeps its proxy in Shared state. Without this reset, a proxy built by an
        ' earlier test would be returned whatever the file holds.
        SharedCode2.ProxyUtil.ResetProxy()
        ' Makes sure the folder exists before the tests write proxy.ini into it.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(proxyConfigFilename))

        IO.File.Delete(proxyConfigFilename)
        Assert.IsFalse(IO.File.Exists(proxyConfigFilename))
    End Sub

End Class

' Supplies a replacement web proxy from proxy.ini under the common application-data folder. When
' that file or its proxyHost entry is missing, it falls back to the caller's proxy. A proxy, once
' built, is cached in a Shared field and returned until ResetProxy clears it. While none is
' cached, each call reads the file again.
Imports System.Net
Imports System.IO

Public Class ProxyUtil
    Shared proxyIni As IniFile
    Shared replacementProxy As WebProxy
    Private Shared filename As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & Config.AppPathName & "\\proxy.ini"

    Public Shared Sub ResetProxy()
        replacementProxy = Nothing
    End Sub

    Public Shared Function SetProxy(ByVal proxy As IWebProxy) As IWebProxy
        Call setProxyProperties()

        If replacementProxy Is Nothing Then
            Return proxy
        Else
            Return replacementProxy
        End If
    End Function

    Public Shared Function GetReplacementProxy() As WebProxy
        Call setProxyProperties()
        Return replacementProxy
    End Function

    Private Shared Function setProxyProperties() As WebProxy
        If replacementProxy Is Nothing Then
            Dim replacementHost As String = getProxyHost()
            ' A missing entry comes back as Nothing, which VB string comparison treats as equal to
            ' "", so no proxy is built.
            If replacementHost <> "" Then
                Dim replacementPort As Integer = getProxyPort()
                ' Example: proxyHost=proxyhost and proxyPort=8080 give a proxy for host proxyhost
                ' on port 8080.
                replacementProxy = New WebProxy(replacementHost, replacementPort)
            End If
        End If

        Return replacementProxy
    End Function

    Private Shared Function initIniFile() As Boolean
        If IO.File.Exists(filename) Then
            proxyIni = New IniFile(filename)
            Return True
        End If
        Return False
    End Function

    Private Shared Function getProxyHost() As String
        If initIniFile() Then
            Return proxyIni.getIniParameter("Proxy", "proxyHost")
        End If
        Return ""
    End Function

    Private Shared Function getProxyPort() As Integer
        ' Relies on proxyIni having just been set by getProxyHost, so this must only run after a
        ' non-empty host was read.
        Dim portString As String = proxyIni.getIniParameter("Proxy", "proxyPort")
        Try
            If portString = "" Then
                Throw New Exception("No port setting found.")
            End If

            Dim port As Integer = System.Convert.ToInt32(portString)

            Return port
        Catch ex As Exception
            Throw New Exception("Invalid Proxy port in config file. Port " & portString & "not a valid number." & ex.ToString)
        End Try
    End Function
End Class

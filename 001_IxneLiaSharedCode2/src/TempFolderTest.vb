Imports NUnit.Framework

''' <summary>
''' Base of the fixtures that write files or show forms. Each test gets a new folder under the
''' system temp folder, with Config and the shared Log pointed into it; afterwards both are
''' pointed back and the folder is removed.
''' </summary>
Public MustInherit Class TempFolderTest
    Protected TempDir As String
    Private _configFile As String
    Private _logFile As String
    Private _timer As Timer

    Protected ReadOnly Property LogPath() As String
        Get
            Return IO.Path.Combine(TempDir, "Logfile.txt")
        End Get
    End Property

    <SetUp()> Public Sub MakeTempFolder()
        TempDir = FileUtil.GenerateTempDirectory(IO.Path.GetTempPath())
        _configFile = Config.GetFilename()
        _logFile = Log.FilePath
        Config.setFilename(IO.Path.Combine(TempDir, "Config.ini"))
        Log.setFilename(LogPath)
    End Sub

    <TearDown()> Public Sub RemoveTempFolder()
        If _timer IsNot Nothing Then _timer.Dispose()
        _timer = Nothing
        Config.setFilename(_configFile)
        Log.setFilename(_logFile)
        IO.Directory.Delete(TempDir, True)
    End Sub

    ''' <summary>
    ''' Drives the modal forms a test then shows: every 100 ms, on this thread's message loop,
    ''' onTick gets the forms open. After 20 seconds it closes them all instead, so no test hangs.
    ''' </summary>
    Protected Sub EveryTick(ByVal onTick As Action(Of Form()))
        Dim deadline As DateTime = Now.AddSeconds(20)
        _timer = New Timer With {.Interval = 100}
        AddHandler _timer.Tick, Sub()
                                    Dim forms As New List(Of Form)
                                    For Each f As Form In Application.OpenForms
                                        forms.Add(f)
                                    Next
                                    If Now < deadline Then
                                        onTick(forms.ToArray())
                                    Else
                                        For Each f As Form In forms
                                            f.Close()
                                        Next
                                    End If
                                End Sub
        _timer.Start()
    End Sub
End Class

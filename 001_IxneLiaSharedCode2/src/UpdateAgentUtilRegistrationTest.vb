Imports Microsoft.Win32
Imports NUnit.Framework

''' <summary>
''' Mono keeps HKLM as files under MONO_REGISTRY_PATH (else beside its machine.config), read
''' once, the first time the registry is used. Unless the run has set it, this fixture points it
''' at a temp folder of its own, and removes that folder when done.
''' </summary>
<TestFixture()> Public Class UpdateAgentUtilRegistrationTest
    Inherits TempFolderTest

    Private _registryPath As String
    Private _versionInfoPath As String

    <TestFixtureSetUp()> Public Sub UseTempRegistry()
        If Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH") Is Nothing Then
            _registryPath = FileUtil.GenerateTempDirectory(IO.Path.GetTempPath())
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", _registryPath)
        End If
    End Sub

    <TestFixtureTearDown()> Public Sub RemoveTempRegistry()
        If _registryPath Is Nothing Then Return
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Nothing)
        IO.Directory.Delete(_registryPath, True)
    End Sub

    <SetUp()> Public Sub UseTempVersionInfo()
        _versionInfoPath = UpdateAgentUtil.VersionInfoPath
        UpdateAgentUtil.VersionInfoPath = TempDir
    End Sub

    ''' <summary>
    ''' Mono writes a changed key a few seconds later; this writes it now, before its folder goes.
    ''' </summary>
    <TearDown()> Public Sub PutBackVersionInfo()
        UpdateAgentUtil.VersionInfoPath = _versionInfoPath
        For Each key As String In New String() {"SOFTWARE\IxneLia\SC2Sample\Installation", "SOFTWARE\IxneLia\SC2Values"}
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(key)
            If regKey IsNot Nothing Then regKey.Flush()
        Next
    End Sub

    ''' <summary>
    ''' The registry holds the installed version and folder; the version XML holds the package,
    ''' which UpdateVersion changes.
    ''' </summary>
    <Test()> Public Sub RegisterApplication()
        UpdateAgentUtil.registerApplication("SC2Sample", "1.2.3")
        Assert.AreEqual("1.2.3", UpdateAgentUtil.getInstallationVersion("SC2Sample"))
        Assert.IsTrue(IO.File.Exists(IO.Path.Combine(UpdateAgentUtil.getInstallationDirectory("SC2Sample"), "IxneLia.SharedCode2.dll")))

        Dim copyList As New List(Of UpdateAgentUtil.PostAction)
        copyList.Add(New UpdateAgentUtil.PostAction With {.FromDir = "new", .ToDir = "bin"})
        UpdateAgentUtil.registerApplication("SC2Sample", "1.2.3", "/opt/sample", "SampleSvc", copyList)
        UpdateAgentUtil.UpdateVersion("SC2Sample", "1.2.4")

        Dim installed As UpdateAgentUtil.Package = UpdateAgentUtil.getInstalledPackage("SC2Sample")
        Assert.AreEqual("1.2.4", installed.Vesion)
        Assert.AreEqual("/opt/sample", installed.Path)
        StringAssert.Contains("<Item1 FromDir=""new"" ToDir=""bin"" />", IO.File.ReadAllText(IO.Path.Combine(TempDir, "SC2Sample.xml")))
    End Sub

    ''' <summary>
    ''' An Integer is kept as a number and read back as text; a missing value gives the default;
    ''' DeleteValue is False only for a missing key.
    ''' </summary>
    <Test()> Public Sub RegistryValues()
        RegistryUtil.SetValue("SOFTWARE\IxneLia\SC2Values", "Count", 5)
        Assert.AreEqual(RegistryValueKind.DWord, Registry.LocalMachine.OpenSubKey("SOFTWARE\IxneLia\SC2Values").GetValueKind("Count"))
        Assert.AreEqual("5", RegistryUtil.GetValue("SOFTWARE\IxneLia\SC2Values", "Count"))
        Assert.AreEqual("none", RegistryUtil.GetValue("SOFTWARE\IxneLia\SC2Values", "Other", "none", RegistryUtil.AccessType.LocalMachine))

        Assert.IsTrue(RegistryUtil.DeleteValue("SOFTWARE\IxneLia\SC2Values", "Count", RegistryUtil.AccessType.LocalMachine))
        Assert.AreEqual("", RegistryUtil.GetValue("SOFTWARE\IxneLia\SC2Values", "Count"))
        Assert.IsFalse(RegistryUtil.DeleteValue("SOFTWARE\IxneLia\SC2Missing", "Count", RegistryUtil.AccessType.LocalMachine))
    End Sub

End Class

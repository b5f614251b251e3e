' Base class for the test fixtures. Its fixture setup fixes the config file, the test-data and
' temporary directories, and the test-constants ini. Its read-only properties look up login names
' and passwords in that ini on every access. TemporaryDirectory and TestDataDirectory stay Nothing
' until TestFixtureSetUp has run.
Imports NUnit.Framework
Public Class IxneLiaTest
    Dim _temporaryDirectory As String
    Dim _testDataDirectory As String
    ''' <summary>
    ''' Created without a path; TestFixtureSetUp assigns filePath before any credential property can
    ''' find a value.
    ''' </summary>
    Dim _TestConstantsIni As IniFile = New IniFile()
    Public Property TemporaryDirectory() As String
        Get
            Return _temporaryDirectory
        End Get
        Set(ByVal value As String)
            _temporaryDirectory = value
        End Set
    End Property

    Public Property TestDataDirectory() As String
        Get
            Return _testDataDirectory
        End Get
        Set(ByVal value As String)
            _testDataDirectory = value
        End Set
    End Property

    Public ReadOnly Property TestConstantsIni() As IniFile
        Get
            Return _TestConstantsIni
        End Get
    End Property

    Public ReadOnly Property UserNameIxnelia() As String
        Get
            Return Me.TestConstantsIni.getIniParameter("IxneLiaLogin", "Username")
        End Get
    End Property

    Public ReadOnly Property PasswordIxnelia() As String
        Get
            Return Me.TestConstantsIni.getIniParameter("IxneLiaLogin", "Password")
        End Get
    End Property

    Public ReadOnly Property UserNameNoPermission() As String
        Get
            Return Me.TestConstantsIni.getIniParameter("NoPermissionLogin", "Username")
        End Get
    End Property

    Public ReadOnly Property PasswordNoPermission() As String
        Get
            Return Me.TestConstantsIni.getIniParameter("NoPermissionLogin", "Password")
        End Get
    End Property

    Public ReadOnly Property UserNameManager() As String
        Get
            Return Me.TestConstantsIni.getIniParameter("ManagerLogin", "Username")
        End Get
    End Property

    Public ReadOnly Property PasswordManager() As String
        Get
            Return Me.TestConstantsIni.getIniParameter("ManagerLogin", "Password")
        End Get
    End Property

    ''' <summary>
    ''' NUnit calls this once per fixture before any test. An override must call
    ''' MyBase.TestFixtureSetUp, or the directories and the ini path stay unset.
    ''' </summary>
    <TestFixtureSetUp()> Public Overridable Sub TestFixtureSetUp()
        ' Named after the machine, so each machine keeps its own settings file.
        Config.setFilename("D:/Data/Cvs/DotNet/TestData/" + System.Environment.MachineName + ".ini")
        TestDataDirectory = FileUtil.ScrubFileName("D:/Data/Cvs/DotNet/TestData")
        TestConstantsIni.filePath = "D:/Data/Cvs/DotNet/TestData/TestConstants.ini"

        TemporaryDirectory = FileUtil.ScrubFileName("d:/temp/Tests")
        ' Creates any missing parent folders and does nothing if the folder already exists.
        IO.Directory.CreateDirectory(TemporaryDirectory)
    End Sub
End Class

' Exercises IniFile reads and writes through one shared instance aimed at test.ini in the
' application's base directory. Setup deletes that file before each test, so every test starts
' from a missing file. Lookups with a Nothing section or key, or with an absent entry, must return
' the supplied default or Nothing. Writes must overwrite old values and create the file, and whole
' sections must round-trip as Hashtables.
Imports System
Imports NUnit.Framework

''' <summary>
''' testIni is Shared, so Setup points its filePath back at test.ini before every test in this
''' fixture.
''' </summary>
<TestFixture()> Public Class IniFileTest
    Inherits IxneLiaTest
    Private myTempDir As String
    Private testRoot As String
    ''' <summary>
    ''' Shared with testIni, so every test in the fixture reads and writes this same file.
    ''' </summary>
    Private Shared filename As String = String.Concat(AppDomain.CurrentDomain.BaseDirectory, "\\test.ini")
    Private Shared testIni As IniFile = New IniFile(filename)

    <SetUp()> Public Sub Setup()
        ' Deleting a missing file is not an error, so this also passes on a first run; the assert
        ' then confirms the file is really gone.
        IO.File.Delete(filename)
        Assert.IsFalse(FileUtil.FileExists(filename))
        testIni.filePath = filename

        ' Both directories are set by the base fixture setup, which NUnit runs before this
        ' per-test setup.
        myTempDir = TemporaryDirectory() & "\SharedCode2\IniFile\"
        testRoot = TestDataDirectory() & "\SharedCode2\IniFile\"
    End Sub

    <Test()> Public Sub testGetNonExistingIniParameterWithDefault()
        Assert.AreEqual("def1", testIni.getIniParameter(Nothing, "parameter1", "def1"))
        Assert.AreEqual("def1", testIni.getIniParameter("section1", Nothing, "def1"))
        Assert.AreEqual("def1", testIni.getIniParameter("section1", "parameter1", "def1"))
    End Sub

    <Test()> Public Sub testGetNonExistingIniParameter()
        Assert.IsNull(testIni.getIniParameter(Nothing, "parameter1"))
        Assert.IsNull(testIni.getIniParameter("section1", Nothing))
        Assert.IsNull(testIni.getIniParameter("section1", "parameter1"))
    End Sub

    <Test()> Public Sub testSetIniParameter()
        testIni.setIniParameter("section1", "parameter1", "value1")
        Assert.AreEqual("value1", testIni.getIniParameter("section1", "parameter1"))

        testIni.setIniParameter("section1", "parameter1", "value2")
        Assert.AreEqual("value2", testIni.getIniParameter("section1", "parameter1"))
    End Sub

    <Test()> Public Sub testCreatesIniFile()
        testIni.setIniParameter("section1", "parameter1", "value1")

        Assert.IsTrue(FileUtil.FileExists(filename))
    End Sub

    <Test()> Public Sub GetIniSection()
        ' Reads a prepared file from the test-data tree, which must hold name1=value1 and
        ' name2=value2 under mysection.
        Dim fileToParse As String = System.IO.Path.Combine(testRoot, "GetIniSection.ini")
        testIni.filePath = fileToParse
        Dim iniHash As Hashtable = testIni.GetINISection("mysection")

        Assert.AreEqual("value1", iniHash("name1"))
        Assert.AreEqual("value2", iniHash("name2"))
    End Sub

    <Test()> Public Sub SetIniSection()
        Dim fileToParse As String = System.IO.Path.Combine(TemporaryDirectory, "SetIniSection.ini")
        ' Removed first, so the values asserted below can only come from this SetINISection call.
        IO.File.Delete(fileToParse)
        testIni.filePath = fileToParse

        Dim iniHash As New System.Collections.Hashtable()
        iniHash.Add("name1", "value1")
        iniHash.Add("name2", "value2")
        testIni.SetINISection("mysection", iniHash)

        Assert.AreEqual("value1", testIni.getIniParameter("mysection", "name1"))
        Assert.AreEqual("value2", testIni.getIniParameter("mysection", "name2"))
    End Sub

End Class

Imports NUnit.Framework

<TestFixture()> Public Class ConfigTest
    Inherits TempFolderTest

    ''' <summary>
    ''' Settings go through IniFile into Config.ini and come back as text, numbers, Booleans and
    ''' enums, with the default where a key is missing or does not parse.
    ''' </summary>
    <Test()> Public Sub SettingsReadAndWritten()
        Config.SetSetting("App", "Name", "Sample")
        Config.SetSetting("App", "Count", "12")
        Config.SetSetting("App", "Visible", "True")
        Config.SetSetting("LogFile", "Level", "Essential")
        Config.SetSetting("LogFile", "AutoClean", Config.BooleanToYesNoOption(False).ToString())

        ' A second IniFile on the path from GetFilename reads the value independently of Config's
        ' own _settings instance.
        Assert.AreEqual("Sample", New IniFile(Config.GetFilename()).GetINISection("App")("Name"))
        Assert.AreEqual("Sample", Config.getSetting("App", "Name"))
        Assert.IsNull(Config.getSetting("App", "Missing"))
        Assert.AreEqual("none", Config.getSetting("App", "Missing", "none"))
        Assert.AreEqual(12, Config.getIntegerSetting("App", "Count", 5))
        ' "Sample" does not parse as an Integer, so TryParse fails and the default 5 is returned.
        Assert.AreEqual(5, Config.getIntegerSetting("App", "Name", 5))
        Assert.IsTrue(Config.getBooleanSetting("App", "Visible", False))
        Assert.AreEqual(LogFile.LogLevel.Essential, Config.getEnumSetting("LogFile", "Level", GetType(LogFile.LogLevel), LogFile.LogLevel.Verbose))
        ' "Sample" is not a LogLevel member name, so IsDefined is False and the Verbose default
        ' comes back.
        Assert.AreEqual(LogFile.LogLevel.Verbose, Config.getEnumSetting("App", "Name", GetType(LogFile.LogLevel), LogFile.LogLevel.Verbose))
        Assert.IsFalse(Config.YesNoOptionToBoolean(Config.getYesNoSetting("LogFile", "AutoClean", Config.YesNoOption.Yes)))
    End Sub

End Class

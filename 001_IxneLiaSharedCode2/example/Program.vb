Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Runs a few of the library's jobs in a folder of its own, the first argument or else a new
''' folder under the system temp folder, and prints what each gave.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim folder As String
        If args.Length > 0 Then
            folder = Directory.CreateDirectory(args(0)).FullName
        Else
            folder = FileUtil.GenerateTempDirectory(Path.GetTempPath())
        End If
        Console.WriteLine("Working in " & folder)

        ' Settings: an INI file written and read through Config.
        Config.setFilename(Path.Combine(folder, "Config.ini"))
        Config.SetSetting("Example", "Greeting", "Hello")
        Config.SetSetting("LogFile", "Level", "Essential")
        Console.WriteLine("[Example] Greeting = " & Config.getSetting("Example", "Greeting"))
        Console.WriteLine("[Example] Count, missing, default 42 = " & Config.getIntegerSetting("Example", "Count", 42))

        ' Logging: the level comes from Config, so the Verbose entry is left out.
        Dim logPath As String = Path.Combine(folder, "Logfile.txt")
        Log.setFilename(logPath)
        Log.logEvent("Example started")
        Log.logEvent("Verbose detail", LogFile.LogLevel.Verbose)
        Dim entry As LogEntry = Log.createLogEntry("Zip and gzip")
        entry.LogLevel = LogFile.LogLevel.Essential

        ' Zip: a zip of the settings file has that entry replaced and read back; gzip of the log.
        Dim zipFile As String = Path.Combine(folder, "settings.zip")
        Call New FastZip().CreateZip(zipFile, folder, False, "\.ini$")
        ZipUtil.replaceZipEntry(zipFile, "Config.ini", System.Text.Encoding.ASCII.GetBytes("[Example]" & vbCrLf & "Greeting=Replaced" & vbCrLf))
        Console.WriteLine("Config.ini in the zip now reads: " & System.Text.Encoding.ASCII.GetString(ZipUtil.getZipEntry(zipFile, "Config.ini")).Replace(vbCrLf, " "))
        Dim logBytes() As Byte = FileUtil.ReadFile(logPath)
        Console.WriteLine("Log gzipped: " & logBytes.Length & " -> " & ZipUtil.compress(logBytes).Length & " bytes")
        entry.Flush()

        ' File and text helpers.
        Console.WriteLine("settings.zip: " & FileUtil.FormatFileSize(FileUtil.GetFileSize(zipFile)) & ", SHA1 " & FileUtil.GetFileHash(zipFile))
        Console.WriteLine("Now in US form: " & TextUtil.DateToStringUS(Now))

        Console.WriteLine("Log:")
        Console.Write(File.ReadAllText(logPath))
    End Sub

End Module

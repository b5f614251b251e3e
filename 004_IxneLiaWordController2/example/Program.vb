Imports IxneLia.SharedCode2
Imports IxneLia.WordController2
Imports IxneLia.WordController2.Enumerations

''' <summary>
''' Runs the Word controller's jobs once: detects Word, installs the sample macro file, makes a
''' report from the sample template, fills its bookmarks and custom properties, runs a macro, prints
''' it, saves it as text and downgrades it. Everything goes to a new folder "Example" beside the
''' program, Word's settings too. An argument sets the version Word reports, e.g. 14.0.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim folder As String = Path.Combine(here, "Example")
        ' The Example folder is deleted and rebuilt on each run, so no file from an earlier run
        ' mixes with this run's output.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        ' Config points at Word.ini inside the folder before any setting is written, so the
        ' settings below land there.
        Config.setFilename(Path.Combine(folder, "Word.ini"))
        Config.SetSetting("Word", "StartupPath", Path.Combine(folder, "STARTUP"))
        Config.SetSetting("Word", "PrintFolder", Path.Combine(folder, "Prints"))
        ' Two comma-separated printer names. Printing later targets "Second", and its output is
        ' looked for under Prints\Second.
        Config.SetSetting("Word", "Printers", "Printer,Second")
        ' Only the first argument is used, and it sets the version Word reports.
        If args.Length > 0 Then Config.SetSetting("Word", "Version", args(0))

        Console.WriteLine("Word version " & WordControllerFactory.officeVersionNumber & ", usable: " & WordControllerFactory.wordInstalled())
        ' The factory picks the controller class, and its type name is printed to show which one
        ' was chosen.
        Dim wc As WordController2 = WordControllerFactory.getWordController()
        Console.WriteLine("Controller: " & wc.GetType().Name)
        ' The controller takes the file name after the last backslash.
        wc.installMacroFile(FileUtil.ScrubFileName(Path.Combine(here, "TestData", "Macros.dot")))
        ' Lists the file names in Word's startup folder, where the macro file was just installed.
        Console.WriteLine("Startup folder: " & wc.getWordStartupDirectory() & ": " & String.Join(", ", Directory.GetFiles(wc.getWordStartupDirectory()).Select(AddressOf Path.GetFileName)))
        wc.openWordApplication()
        wc.BeginKillWordWindowsThread()

        Dim report As String = Path.Combine(folder, "Report.doc")
        wc.newDocument(Path.Combine(here, "TestData", "ReportTemplate.dot"), report)
        wc.setDocumentWindowState(report, WordWindowState.WordWindowStateMinimized)
        Dim bookmarks As Hashtable = wc.getDocumentBookmarks(report)
        Show("Bookmarks from the template", bookmarks)
        ' Keys are bookmark names and values are the text to write. setDocumentBookmarks returns
        ' the names the report lacks, which are printed.
        bookmarks("PATIENT_NAME") = "Jane Roe"
        bookmarks("BODY_BOOKMARK") = "No abnormality found."
        bookmarks("SIGNATURE") = "Dr. Smith"
        Console.WriteLine("Bookmarks not in the report: " & wc.setDocumentBookmarks(report, bookmarks))
        Dim properties As Hashtable = wc.getCustomProperties(report)
        properties("ReportId") = "1001"
        wc.setCustomProperties(report, properties)
        ' Saved before closing, so the reads after closeDocument show what the file keeps.
        wc.saveDocument(report, False)
        wc.callApplicationMacro("setDocumentStart")
        Console.Write("Macros: " & vbCrLf & wc.getDocumentMacroNames(report))
        Try
            ' A macro that does not exist. Its error and inner cause are printed, and the run goes
            ' on.
            wc.callApplicationMacro("noSuchMacro")
        Catch ex As Exception
            Console.WriteLine(ex.Message & ": " & ex.InnerException.Message)
        End Try
        wc.setDocumentWindowState(report, WordWindowState.WordWindowStateVisible)
        wc.closeDocument(report)

        Show("Bookmarks read again", wc.getDocumentBookmarks(report))
        Show("Custom properties read again", wc.getCustomProperties(report))
        wc.printDocument(report, False, "Second")
        ' The first file in Prints\Second counts as the printed copy. Word's active printer is
        ' shown afterwards.
        Console.WriteLine("Printed on Second: " & Directory.GetFiles(Path.Combine(folder, "Prints", "Second"))(0) & "; Word's printer is " & wc.getActivePrinter() & " again")
        ' Format 2 is plain text, so the output is Report.txt. Line feeds are printed as " / " to
        ' keep it on one line.
        wc.saveDocumentAs(report, "Report", folder, 2, True)
        Console.WriteLine("Saved as text (2): " & File.ReadAllText(Path.Combine(folder, "Report.txt")).Replace(vbLf, " / "))
        Try
            ' 9999 is an unknown format code. The controller's failure arrives as
            ' WordCommunicationException, and its inner message is printed.
            wc.saveDocumentAs(report, "Report", folder, 9999)
        Catch ex As WordController2.WordCommunicationException
            Console.WriteLine("Saving as 9999: " & ex.InnerException.Message)
        End Try
        Console.WriteLine("Word 2007 format: " & WordUtil.IsWord2007(report))
        ' The 2003 controller leaves the file as it is. The other controllers save it in place as
        ' format 0.
        wc.downgradeDocument(report)
        Console.WriteLine("Word 2007 format after downgradeDocument: " & WordUtil.IsWord2007(report))
        wc.cleanUp()
        Console.WriteLine("Done; files in " & folder)
    End Sub

    Private Sub Show(ByVal title As String, ByVal table As Hashtable)
        Console.WriteLine(title & ":")
        ' Keys are sorted so output order does not depend on the Hashtable. Every key must be a
        ' String, or Cast throws.
        For Each key As String In table.Keys.Cast(Of String)().OrderBy(Function(k) k)
            Console.WriteLine("  " & key & " = " & CStr(table(key)))
        Next
    End Sub

End Module

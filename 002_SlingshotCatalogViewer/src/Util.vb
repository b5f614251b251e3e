' Static helpers with no shared state: they pull icons out of executables through shell32, build
' message boxes and display strings for Physician and VoiceWorktype objects, and make sample or
' blank instances of those types and Patient. They also flatten, dump and merge Hashtables, check
' for a network connection with one web request, and write to the Windows event log. ShellIcon is
' a thin wrapper over ExtractIcon, which fetches both sizes of one icon, copies the one asked for
' and releases both native handles before returning. The other methods stand alone and can be
' called in any order.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Collections
Imports IxneLia
Imports IxneLia.SharedCode2


Public Class Util
#Region "Constants"
    Private Const MF_REMOVE As Integer = &H1000&
    Private Const MF_BYPOSITION As Integer = &H400&
#End Region

#Region "Win32 Functions"
    ''' <summary>
    ''' Auto marshals the path as ANSI or Unicode to suit the platform; the shell fills the two
    ''' arrays with up to nIcons large and small icon handles starting at nIconIndex.
    ''' </summary>
    Private Declare Auto Function ExtractIconEx Lib "shell32.dll" ( _
        ByVal lpszFile As String, _
        ByVal nIconIndex As Integer, _
        ByVal phiconLarge As IntPtr(), _
        ByVal phiconSmall As IntPtr(), _
        ByVal nIcons As Integer) As Integer

    ''' <summary>
    ''' Frees a handle that ExtractIconEx returned; each extracted icon handle needs one such call.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" ( _
        ByVal hIcon As IntPtr) As Boolean

    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" ( _
        ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Long

    Private Declare Function DrawMenuBar Lib "user32" ( _
        ByVal Hwnd As Long) As Long

    Private Declare Function GetMenuItemCount Lib "user32" ( _
        ByVal hMenu As Long) As Long

    Private Declare Function GetSystemMenu Lib "user32" ( _
        ByVal Hwnd As Long, _
        ByVal bRevert As Long) As Long

    Private Declare Function RemoveMenu Lib "user32" ( _
        ByVal hMenu As Long, _
        ByVal nPosition As Long, _
        ByVal wFlags As Long) As Long
#End Region

#Region "Static Methods"
    ''' <summary>
    ''' Takes the icon at the given index from the shell's own icon resources, small by default.
    ''' </summary>
    Public Shared Function ShellIcon(ByVal index As Integer, Optional ByVal Large As Boolean = False) As Icon
        Return ExtractIcon("shell32.dll", index, Large)
    End Function

    ''' <summary>
    ''' Asks for exactly one icon in both sizes, keeps a managed copy of the size chosen by Large,
    ''' and destroys both native handles, so the caller gets no handle to free.
    ''' </summary>
    Public Shared Function ExtractIcon(ByVal executable As String, ByVal index As Integer, Optional ByVal Large As Boolean = False) As Icon
        Dim hSmallIcons(0) As IntPtr
        Dim hLargeIcons(0) As IntPtr
        Dim retIcon As Icon
        Dim iconKey As RegistryKey

        iconKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellIcons()")

        ' The one-element arrays match the count of 1, so only slot 0 of each is ever filled.
        ExtractIconEx(executable, index, hLargeIcons, hSmallIcons, 1)
        If Large Then
            ' The Clone is what keeps the result valid after DestroyIcon runs on the handle that
            ' FromHandle wrapped.
            retIcon = CType(Icon.FromHandle(hLargeIcons(0)).Clone(), Icon)
        Else
            retIcon = CType(Icon.FromHandle(hSmallIcons(0)).Clone(), Icon)
        End If
        ' The returned Icon owns its own copy, so both extracted handles are destroyed here.
        DestroyIcon(hSmallIcons(0))
        DestroyIcon(hLargeIcons(0))
        ' Clearing the slots leaves no freed handle lying in the arrays.
        hSmallIcons(0) = IntPtr.Zero
        hLargeIcons(0) = IntPtr.Zero

        Return retIcon
    End Function

    ''' <summary>
    ''' A null physician is reported to debug output and no box is shown.
    ''' </summary>
    Public Shared Sub showPhysician(ByVal phy As Physician, Optional ByVal message As String = "Physician Properties: ")
        If phy Is Nothing Then
            Debug.WriteLine("Util.showPhysician - The Physician is null")
            Return
        End If
        ' Unlike formatPhysician, the full middle name is shown here, along with the ID.
        MsgBox(message & " " + vbCrLf + "First Name - " & phy.firstName & vbCrLf & "Last Name - " & phy.lastName & vbCrLf + "Middle Name  - " & phy.middleName & vbCrLf & "Title - " & phy.title & vbCrLf & "ID - " & phy.id)
    End Sub

    Public Shared Sub showWorktype(ByVal wt As VoiceWorktype, Optional ByVal message As String = "Worktype Properties: ")
        If wt Is Nothing Then
            Debug.WriteLine("Util.showWorktype - The worktype is null")
            Return
        End If
        MsgBox(message & " " + vbCrLf + "Name - " & wt.id & vbCrLf + "Description  - " & wt.description)
    End Sub

    ''' <summary>
    ''' Returns fixed sample values, usable as a placeholder worktype.
    ''' </summary>
    Public Shared Function getDummyWorktype() As VoiceWorktype
        Dim wt As New VoiceWorktype

        wt.id = "0011"
        wt.description = "Sample Worktype"
        Return wt
    End Function

    ''' <summary>
    ''' The middle name is not set, so formatPhysician renders this one as "Sample Physician, M.D.
    ''' (999)".
    ''' </summary>
    Public Shared Function getDummyPhysician() As Physician
        Dim phy As New Physician

        phy.firstName = "Sample"
        phy.lastName = "Physician"
        phy.id = "999"
        phy.title = "M.D."
        Return phy
    End Function

    ''' <summary>
    ''' Gives "description (id)", for example "Sample Worktype (0011)"; a null worktype gives an
    ''' empty string.
    ''' </summary>
    Public Shared Function formatWorktype(ByVal wt As VoiceWorktype) As String
        If wt Is Nothing Then Return ""
        Dim fmtString = wt.description & " (" & wt.id & ")"
        Return fmtString
    End Function

    ''' <summary>
    ''' Builds "first [middle initial] last[, title][ (id)]"; a first name "Ann", middle "Lee", last
    ''' "Ray" and no title with includeID False give "Ann L Ray". A null physician gives "", and
    ''' each result is also echoed to debug output.
    ''' </summary>
    Public Shared Function formatPhysician(ByVal phys As Physician, Optional ByVal includeID As Boolean = True) As String
        If phys Is Nothing Then Return ""
        Dim fmtString = phys.firstName
        ' VB treats a Nothing string as equal to "", so an unset middle name is skipped here as
        ' well, and only its first character is kept, with no period.
        If phys.middleName <> "" Then fmtString = fmtString + " " & phys.middleName.Substring(0, 1)
        fmtString = fmtString + " " & phys.lastName
        If phys.title <> "" Then fmtString = fmtString + ", " & phys.title
        If includeID Then fmtString = fmtString + " (" & phys.id & ")"
        Debug.WriteLine(fmtString)
        Return fmtString
    End Function

    ''' <summary>
    ''' Keeps only the values and drops the keys; their order follows the Hashtable's enumeration,
    ''' not insertion. A null table gives an empty list.
    ''' </summary>
    Public Shared Function HashtableToArraylist(ByVal table As Hashtable) As ArrayList
        If table Is Nothing Then Return New ArrayList
        Dim result As New ArrayList
        Dim key As Object
        Dim value As Object

        For Each key In table.Keys
            value = table(key)
            result.Add(value)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Each entry adds a blank line, a type line, and a line holding both key and value. Values are
    ''' printed through ToString.
    ''' </summary>
    Public Shared Function showHashtableContents(ByVal table As Hashtable) As String
        If table Is Nothing Then
            Debug.WriteLine("The table is null")
            Return ""
        End If
        Dim result = "The hashtable contains " & table.Count.ToString() & " elements:" & vbCrLf
        Dim key As Object
        Dim value As Object
        For Each key In table.Keys
            value = table(key)
            result += vbCrLf
            result = result & "   Element Type = " & value.GetType().ToString() & vbCrLf
            result = result & "   Element Key = " & key.ToString()
            result = result & "   Element Value = " & value.ToString() & vbCrLf
        Next key

        Return result
    End Function

    ''' <summary>
    ''' Each value is converted implicitly to VoiceWorktype, so a value of any other type throws
    ''' InvalidCastException partway through.
    ''' </summary>
    Public Shared Function showWorktypeHashtableContents(ByVal table As Hashtable) As String
        If table Is Nothing Then
            Debug.WriteLine("The table is null")
            Return ""
        End If
        Dim result = "The hashtable contains " & table.Count.ToString() & " elements:" & vbCrLf
        Dim key As Object
        Dim value As VoiceWorktype
        For Each key In table.Keys
            value = table(key)
            result += vbCrLf
            result = result & "   Element Type = " & value.GetType().ToString() & vbCrLf
            result = result & "   Element Key = " & key.ToString()
            result = result & "   Element Value = " & value.id & ", " & value.description & vbCrLf
        Next key

        Return result
    End Function

    ''' <summary>
    ''' Same layout as the worktype dump, but each value must be a Physician and its id, first and
    ''' last name are printed.
    ''' </summary>
    Public Shared Function showPhysicianHashtableContents(ByVal table As Hashtable) As String
        If table Is Nothing Then
            Debug.WriteLine("The table is null")
            Return ""
        End If
        Dim result = "The hashtable contains " & table.Count.ToString() & " elements:" & vbCrLf
        Dim key As Object
        Dim value As Physician
        For Each key In table.Keys
            value = table(key)
            result += vbCrLf
            result = result & "   Element Type = " & value.GetType().ToString() & vbCrLf
            result = result & "   Element Key = " & key.ToString()
            result = result & "   Element Value = " & value.id & ", " & value.firstName + " " & value.lastName & vbCrLf
        Next key

        Return result
    End Function

    ''' <summary>
    ''' Starts from a shallow clone of a and adds only the keys of b that a lacks, so a's value wins
    ''' on a duplicate: a {1:"x"} and b {1:"y", 2:"z"} give {1:"x", 2:"z"}. Neither input is
    ''' changed.
    ''' </summary>
    Public Shared Function mergeHastables(ByVal a As Hashtable, ByVal b As Hashtable) As Hashtable
        Dim results As Hashtable
        Dim value As Object
        Dim key As Object
        results = a.Clone
        If results Is Nothing Then Return New Hashtable

        For Each key In b.Keys
            If Not results.ContainsKey(key) Then
                value = b.Item(key)
                results.Add(key, value)
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Every string field is set to "" rather than left as Nothing, so callers can compare or
    ''' concatenate without null checks.
    ''' </summary>
    Public Shared Function EmptyPatient() As Patient
        Dim patient As New Patient
        patient.dob = ""
        patient.externalId = ""
        patient.firstName = ""
        patient.gender = ""
        patient.lastName = ""
        patient.middleName = ""
        patient.mothersId = ""
        patient.mothersMaidenName = ""
        patient.mrn = ""
        patient.nationality = ""
        patient.religion = ""
        patient.ssn = ""
        Return patient
    End Function

    ''' <summary>
    ''' physicianType is set to 0 next to the empty strings.
    ''' </summary>
    Public Shared Function EmptyPhysician() As Physician
        Dim result As New Physician
        result.firstName = ""
        result.id = ""
        result.lastName = ""
        result.middleName = ""
        result.physicianType = 0
        result.title = ""

        Return result
    End Function
    Public Shared Function EmptyWorktype() As VoiceWorktype
        Dim result As New VoiceWorktype

        result.description = ""
        result.id = ""

        Return result
    End Function
    ''' <summary>
    ''' Builds the same blank worktype as EmptyWorktype.
    ''' </summary>
    Public Shared Function EmptyVoiceWorktype() As VoiceWorktype
        Dim result As New VoiceWorktype

        result.description = ""
        result.id = ""

        Return result
    End Function

    ''' <summary>
    ''' Returns True only if the request gets a response. Any exception returns False, including the
    ''' WebException that GetResponse throws for an HTTP error status.
    ''' </summary>
    Public Shared Function IsConnectionAvailable() As Boolean
        Dim site As New Uri("http://www.vendor.example")
        Dim wreq As System.Net.WebRequest = System.Net.WebRequest.Create(site)
        Dim wres As System.Net.WebResponse = Nothing

        Try
            wres = wreq.GetResponse()
            wres.Close()
            wreq = Nothing
            Return True
        Catch e As Exception
            ' Any response that was opened is closed before returning so its connection is
            ' released.
            If Not wres Is Nothing Then
                wres.Close()
            End If
            ' A WebException can carry the server's error response, which is closed as well.
            If TypeOf e Is System.Net.WebException AndAlso Not CType(e, System.Net.WebException).Response Is Nothing Then
                CType(e, System.Net.WebException).Response.Close()
            End If
            wreq = Nothing
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Registers the source first, under a log of the same name, if it does not exist yet;
    ''' registering a source needs administrative rights.
    ''' </summary>
    Public Shared Sub WriteEventLog(ByVal source As String, ByVal message As String)
        Dim log As New EventLog

        If EventLog.SourceExists(source) = False Then
            EventLog.CreateEventSource(source, source)

        End If
        log.Source = source
        Try
            log.EnableRaisingEvents = True
            log.WriteEntry(message)
        Finally
            ' The log object is disposed even when WriteEntry throws.
            log.Dispose()
        End Try
    End Sub

End Class 'Util

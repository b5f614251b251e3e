' Checks an update server for newer versions of an application, records installed versions and
' directories under the LocalMachine registry, and keeps one XML version file per package under
' CommonApplicationData. A patch check runs from isPatchAvailable through getPatchList into
' getFile, which downloads a text list from the server. getList then splits that list into lines,
' and calculateLong ranks each line. The five-argument registerApplication rebuilds a package file
' through CreateNewVersionInfoFile, UpdateVersion later rewrites its Version attribute, and
' getInstalledPackage reads it back. All three locate the file as VersionInfoPath plus the package
' name plus ".xml", and each logs its errors through Log.logEvent instead of throwing.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports NUnit.Framework
Imports System.Xml
Imports System.Collections.Generic

''' <summary>
''' Responsible for the update and installation of applications running on a Post.
''' </summary>
''' <remarks></remarks>
Public Class UpdateAgentUtil
    ''' <summary>
    ''' Holds the last value built by AppVersion, which recomputes and overwrites it on every read.
    ''' </summary>
    Protected Shared applicationVersion As String
    ''' <summary>
    ''' Passed to FileUtil.GetFileFromWeb on every getFile call. Setting WebConnTimeOut changes it
    ''' for all later downloads.
    ''' </summary>
    Private Shared _webConnTimeOut As Integer = 30000
    ''' <summary>
    ''' Folder of the per-package version files, each named after its package with an .xml
    ''' extension. CreateNewVersionInfoFile creates this folder when it is absent.
    ''' </summary>
    Public Shared VersionInfoPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\IxneLia\ApplicationVersion"

    Public Enum UpdateType
        Undefined
        Manual
        Automatic
    End Enum

    ''' <summary>
    ''' One copy instruction. CreateNewVersionInfoFile writes each one as a numbered Item element
    ''' carrying FromDir and ToDir attributes.
    ''' </summary>
    Public Class PostAction
        Public FromDir As String
        Public ToDir As String
    End Class

    ''' <summary>
    ''' getInstalledPackage fills this from the Name, Path and Version attributes of a Package
    ''' element, and Vesion holds the Version attribute.
    ''' </summary>
    Public Class Package
        Public Name As String
        Public Path As String
        Public Vesion As String
    End Class

    Public Shared ReadOnly Property AppVersion() As String
        Get
            applicationVersion = CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart) & "." & _
                CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart) & "." & _
                CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart)
            Return applicationVersion
        End Get
    End Property

    Public Shared Property WebConnTimeOut() As Integer
        Get
            Return _webConnTimeOut
        End Get
        Set(ByVal value As Integer)
            _webConnTimeOut = value
        End Set
    End Property
    ''' <summary>
    ''' Provide the current running application with the ability to update the updateAgent.exe
    ''' in the case that one of the files we depend on was updated.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function updateUpdateAgentFromApp() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Determine if a patch is available for the specified application on the specified server.
    ''' </summary>
    ''' <param name="appTitle"></param>
    ''' <param name="installedVersion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isPatchAvailable(ByVal appTitle As String, ByVal installedVersion As String, ByVal serverURI As String) As Boolean
        ' Returns True as soon as any listed version ranks above the installed one, and unlike
        ' isPatchNeeded it does not require the same major number. Example: installed "1.2.0"
        ' against a list of "1.2.0" and "1.2.20" compares 1002000000 with 1002000020, so the
        ' result is True.
        Dim ApplicationPatches As List(Of String) = getPatchList(appTitle, serverURI)
        For Each patchversion As Object In ApplicationPatches
            If calculateLong(installedVersion) < calculateLong(patchversion) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the BOBCAT list of available versions
    ''' </summary>
    ''' <param name="appTitle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getPatchList(ByRef appTitle As String, ByVal serverURI As String) As List(Of String)
        ' Downloads the file named after the application with a .txt extension and returns its
        ' lines in server order, one version per line.
        Return getList(New System.IO.MemoryStream(getFile(appTitle & ".txt", serverURI)))
    End Function

    ''' <summary>
    ''' File convenience method used to obtain an available file from the server.
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getFile(ByVal filename As String, ByVal serverURI As String) As Byte()
        ' serverURI is joined directly in front of "cluster.jsp", so it must already end where
        ' that name can follow. The server picks the file by the file query value.
        Return FileUtil.GetFileFromWeb(serverURI & "cluster.jsp?appComponent=updateAgent&file=" + filename, _webConnTimeOut)
    End Function

    ''' <summary>
    ''' Most applications using UpdateAgentUtil will want to use getCollection. Assumes Unicode is being received
    ''' in the stream because of the byte pattern at the beginning of the string. No byte pattern leads to the
    ''' assumption that ASCII is the decoding requirement.
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <returns></returns>
    ''' <remarks>string</remarks>
    Public Shared Function getList(ByVal stream As Stream) As List(Of String)
        Dim mute As New List(Of String)
        ' StreamReader uses ASCII unless the stream starts with a byte order mark, and then it
        ' uses the encoding that the mark names. This is how a Unicode list gets decoded as
        ' Unicode.
        Dim io As New StreamReader(stream, ASCIIEncoding.ASCII)
        ' Rewinds so the whole stream is read whatever its position, which means the stream must
        ' support seeking.
        io.BaseStream.Seek(0, SeekOrigin.Begin)
        Dim temp As String
        ' Reads until Peek reports the end of the data. A final line break adds no empty entry, so
        ' "a" CrLf "b" CrLf gives two items.
        While (io.Peek > -1)
            temp = io.ReadLine
            mute.Add(temp)
        End While
        ' Closing the reader also closes the stream passed in, so the caller cannot reuse it.
        io.Close()
        Return mute
    End Function

    ''' <summary>
    ''' When not having to worry about sorting the list, most applications will want to use this version of 
    ''' the get List method.
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <returns></returns>
    ''' <remarks>Collection</remarks>
    Public Shared Function getCollection(ByVal stream As IO.Stream) As Microsoft.VisualBasic.Collection
        ' Reads the same way as getList, but returns a VB Collection, which is indexed from 1.
        Dim mute As New Microsoft.VisualBasic.Collection()
        Dim io As New StreamReader(stream, ASCIIEncoding.ASCII)
        io.BaseStream.Seek(0, SeekOrigin.Begin)
        Dim temp As String
        While (io.Peek > -1)
            temp = io.ReadLine
            mute.Add(temp)
        End While
        io.Close()
        Return mute
    End Function

    ''' <summary>
    ''' Potentially useful
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getArrayList(ByVal stream As IO.Stream) As ArrayList
        ' Reads the same way as getList and returns the lines in an untyped ArrayList.
        Dim mute As New ArrayList()
        Dim io As New StreamReader(stream, ASCIIEncoding.ASCII)
        io.BaseStream.Seek(0, SeekOrigin.Begin)
        Dim temp As String
        While (io.Peek > -1)
            temp = io.ReadLine
            mute.Add(temp)
        End While
        io.Close()
        Return mute
    End Function

    ''' <summary>
    ''' Store the version information in the registry.
    ''' </summary>
    ''' <param name="applicationName"></param>
    ''' <param name="applicationVersion"></param>
    ''' <remarks></remarks>
    Public Shared Sub registerVersion(ByVal applicationName As String, ByVal applicationVersion As String)
        ' The key path "SOFTWARE\IxneLia\<name>\Installation" is shared with
        ' registerApplication, getInstallationVersion and getInstallationDirectory, so change
        ' all four together.
        RegistryUtil.SetValue("SOFTWARE\IxneLia\" & applicationName & "\Installation", "Version", applicationVersion, RegistryUtil.AccessType.LocalMachine)
    End Sub

    ''' <summary>
    ''' Wraps the version registration and adds the storage of the installation directory.
    ''' </summary>
    ''' <param name="applicationName"></param>
    ''' <param name="applicationVersion"></param>
    ''' <remarks></remarks>
    Public Shared Sub registerApplication(ByVal applicationName As String, ByVal applicationVersion As String)
        ' Writes the version first, then stores beside it, under the same Installation key, the
        ' path that FileUtil.GetFilePath derives from this assembly's location.
        registerVersion(applicationName, applicationVersion)
        Dim installDir As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        installDir = FileUtil.GetFilePath(installDir)
        RegistryUtil.SetValue("SOFTWARE\IxneLia\" & applicationName & "\Installation", "Directory", installDir, RegistryUtil.AccessType.LocalMachine)
    End Sub

    ''' <summary>
    ''' Obtain the version information from the registry and use it.
    ''' </summary>
    ''' <param name="appTitle"></param>
    ''' <returns>Installation version obtained from registry</returns>
    ''' <remarks></remarks>
    Public Shared Function getInstallationVersion(ByVal appTitle As String) As String
        ' Reads back the Version value that registerVersion stored.
        Return RegistryUtil.GetValue("SOFTWARE\IxneLia\" & appTitle & "\Installation", "Version")
    End Function

    Public Shared Function getInstallationDirectory(ByVal appTitle As String) As String
        ' Reads back the Directory value that the two-argument registerApplication stored.
        Return RegistryUtil.GetValue("SOFTWARE\IxneLia\" & appTitle & "\Installation", "Directory")
    End Function

    ''' <summary>
    ''' Returns true in the instance that the patch applies to the installed version.
    ''' </summary>
    ''' <param name="patchversion">Describes the verion applicability of the patch</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isPatchNeeded(ByRef installedVersion As String, ByRef patchversion As String) As Boolean
        ' Both versions must contain a dot. The major part is the text before the first dot and is
        ' compared as a string, so "01" and "1" count as different.
        Dim installedMajorRev As String = installedVersion.Substring(0, installedVersion.IndexOf("."))
        Dim patchMajorRev As String = patchversion.Substring(0, patchversion.IndexOf("."))
        ' A different major number means the patch never applies, even when it is higher:
        ' installed "0.0.0" against patch "1.0.0" returns False.
        If Not installedMajorRev.Equals(patchMajorRev) Then
            Return False
        End If
        Dim installedVersionInt As Long = calculateLong(installedVersion)
        Dim patchVersionInt As Long = calculateLong(patchversion)
        ' When the majors match, both versions are ranked and compared: "0.0.0" against "0.1.0" is
        ' 0 against 1000000, so the result is True.
        Return installedVersionInt < patchVersionInt
    End Function

    ''' <summary>
    ''' Translates a version number into a numeric value which is useful for comparison.
    ''' </summary>
    ''' <param name="versionString">Eg. 1.2.34</param>
    ''' <returns>Numerical representations using 1 billion, 1 million, 1.</returns>
    ''' <remarks></remarks>
    Public Shared Function calculateLong(ByRef versionString As Object) As Long
        ' Weights the major part by 1,000,000,000, the minor by 1,000,000 and the build by 1, so
        ' "1.2.34" gives 1002000034. Exactly three dot-separated parts are expected. The ordering
        ' stays right only while the minor is below 1000 and the build below 1,000,000.
        Dim result As Long
        Dim ptr As Short
        Dim hold As Object
        hold = versionString
        ' InStr is 1-based, so Left with ptr - 1 takes the text before the dot and Mid with ptr +
        ' 1 takes the text after it.
        ptr = InStr(hold, ".")
        ' Long is needed because a major of 3 or more exceeds the Integer range; for example
        ' "9.0.0" gives 9000000000.
        result = 1000000000 * CDbl((Left(hold, (ptr - 1))))
        hold = Mid(hold, (ptr + 1))
        ptr = InStr(hold, ".")
        result += 1000000 * CDbl((Left(hold, (ptr - 1))))
        hold = Mid(hold, (ptr + 1))
        result += CDbl((Left(hold, Len(hold))))
        Return result
    End Function

    ''' <summary>
    ''' Update the indicated version in the version.xml for the package.
    ''' </summary>
    ''' <param name="packageName"></param>
    ''' <param name="patchversion"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateVersion(ByVal packageName As String, ByVal patchversion As String)
        Try
            Dim doc As XmlDocument = New XmlDocument()
            Dim file As String = Path.Combine(VersionInfoPath, packageName & ".xml")
            ' Loading fails when no package file exists yet, and that failure, like any other
            ' here, is only logged.
            doc.Load(file)

            Log.logEvent("Updating version information...! Patch version is " & patchversion & ".")

            Dim thePackageList As XmlNodeList = doc.SelectNodes("//Package")
            For Each node As XmlNode In thePackageList
                ' Every Package element whose Name equals packageName gets the new version. An
                ' element without a Name or Version attribute throws, and the catch ends the
                ' update.
                If node.Attributes("Name").Value = packageName Then
                    node.Attributes("Version").Value = patchversion
                End If
            Next

            ' Rewrites the whole document over the same file as UTF-16.
            Using writer As XmlTextWriter = New XmlTextWriter(file, CType(System.Text.Encoding.Unicode, System.Text.Encoding))
                doc.WriteTo(writer)
            End Using
        Catch ex As Exception
            Log.logEvent("Error Occured while updating the Version at: " & packageName & " :- " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Registers Apps or Services in VersionInfo.xml
    ''' </summary>
    ''' <param name="appTitle"></param>
    ''' <param name="patchversion"></param>
    ''' <remarks></remarks>
    Public Shared Sub registerApplication(ByVal appTitle As String, ByVal patchversion As String, ByVal appPath As String, ByVal ServiceName As String, ByVal copyList As List(Of PostAction))
        Try
            Dim appXMLPath = Path.Combine(VersionInfoPath, appTitle & ".xml")

            ' Title, version and path must all be non-empty. ServiceName and copyList are not
            ' checked here.
            If Not String.IsNullOrEmpty(appTitle) AndAlso Not String.IsNullOrEmpty(patchversion) AndAlso Not String.IsNullOrEmpty(appPath) Then
                ' Deleting first means the file is rebuilt from these arguments alone, so any
                ' earlier version or copy list in it is lost.
                If File.Exists(appXMLPath) Then File.Delete(appXMLPath)
                CreateNewVersionInfoFile(appTitle, patchversion, appPath, ServiceName, copyList)
            Else : Log.logEvent("NotEnoughInformation:-Application Title: " & appTitle & "Application Version: " & patchversion & "Application Path: " & appPath)
            End If
        Catch ex As Exception
            Log.logEvent("Error Occured while register the Application: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the package file in two stages. First XmlTextWriter writes a skeleton with the
    ''' Package, Program, PostAction and empty CopyList elements. Then, when copyList has entries,
    ''' the file is reloaded and the entries are appended as Item1, Item2 and so on, each with
    ''' FromDir and ToDir. If copyList is Nothing, its Count check throws after the skeleton already
    ''' exists, so the file keeps an empty CopyList and the error is logged.
    ''' </summary>
    Private Shared Sub CreateNewVersionInfoFile(ByVal appTitle As String, ByVal patchversion As String, ByVal appPath As String, _
                                                ByVal ServiceName As String, ByVal copyList As List(Of PostAction))
        Dim appXMLPath = Path.Combine(VersionInfoPath, appTitle & ".xml")
        ' Directory.CreateDirectory also creates any missing parent folders on the way to
        ' VersionInfoPath.
        If Not FileUtil.FolderExists(VersionInfoPath) Then
            Directory.CreateDirectory(VersionInfoPath)
        End If
        Try
            ' A Nothing encoding makes XmlTextWriter write UTF-8, while the later rewrites of this
            ' file use UTF-16.
            Using xmlwriter As XmlTextWriter = New XmlTextWriter(appXMLPath, Nothing)
                xmlwriter.Formatting = Formatting.Indented
                xmlwriter.Indentation = 6
                xmlwriter.Namespaces = False
                xmlwriter.WriteStartDocument()

                xmlwriter.WriteStartElement("", "VersionInfo", "")
                xmlwriter.WriteStartElement("", "Packages", "")
                xmlwriter.WriteStartElement("", "Package", "")
                xmlwriter.WriteAttributeString("Name", appTitle)
                xmlwriter.WriteAttributeString("Version", patchversion)
                xmlwriter.WriteAttributeString("Path", appPath)

                xmlwriter.WriteStartElement("", "Program", "")
                xmlwriter.WriteAttributeString("Name", appTitle)
                xmlwriter.WriteAttributeString("ServiceName", ServiceName)

                xmlwriter.WriteStartElement("", "PostAction", "")
                xmlwriter.WriteStartElement("", "CopyList", "")
                xmlwriter.WriteEndElement() 'Copy List close
                xmlwriter.WriteEndElement() 'PostAction
                xmlwriter.WriteEndElement() 'program
                xmlwriter.WriteEndElement() 'Package
                xmlwriter.WriteEndElement() 'Packages

                ' Flush pushes the buffered skeleton to the file before the document is reloaded
                ' below.
                xmlwriter.Flush()
            End Using

            'Begin adding items to xml
            If copyList.Count > 0 Then
                Dim doc As XmlDocument = New XmlDocument()
                doc.Load(appXMLPath)

                ' The skeleton holds one CopyList, so this outer loop runs once.
                Dim lst As XmlNodeList = doc.SelectNodes("//CopyList")
                For Each node As XmlNode In lst
                    ' num restarts at 1 for each CopyList, which gives the element names Item1,
                    ' Item2 and onward.
                    Dim num As Integer = 1
                    For Each ac As PostAction In copyList
                        Dim itemElement As XmlElement = doc.CreateElement("Item" & CType(num, String))
                        Dim fromdirAttr As XmlAttribute = doc.CreateAttribute("FromDir")
                        fromdirAttr.Value = ac.FromDir
                        itemElement.Attributes.Append(fromdirAttr)

                        Dim todirAttr As XmlAttribute = doc.CreateAttribute("ToDir")
                        todirAttr.Value = ac.ToDir
                        itemElement.Attributes.Append(todirAttr)

                        node.AppendChild(itemElement)
                        num += 1

                        ' The file is rewritten after every appended item, so the last pass leaves
                        ' the complete list on disk.
                        Using writer As XmlTextWriter = New XmlTextWriter(appXMLPath, System.Text.Encoding.Unicode)
                            doc.WriteTo(writer)
                        End Using
                    Next
                Next
            End If

            Log.logEvent(appTitle & ".xml file created")
        Catch ex As Exception
            Log.logEvent("Error Occured while creating New Versioninfo.xml: " & ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads the package file that registerApplication wrote and copies the attributes of the
    ''' matching Package element; when several elements match, the last one wins. A missing file or
    ''' attribute is logged, and the returned Package then has some or all of its fields left as
    ''' Nothing.
    ''' </summary>
    Public Shared Function getInstalledPackage(ByVal packageName As String) As Package
        Dim installedPackage As New Package

        Try
            Dim doc As XmlDocument = New XmlDocument()
            Dim file As String = Path.Combine(VersionInfoPath, packageName & ".xml")
            doc.Load(file)
            Dim thePackageList As XmlNodeList = doc.SelectNodes("//Package")
            For Each node As XmlNode In thePackageList
                If node.Attributes("Name").Value = packageName Then
                    installedPackage.Name = node.Attributes("Name").Value.ToString
                    installedPackage.Path = node.Attributes("Path").Value.ToString
                    installedPackage.Vesion = node.Attributes("Version").Value.ToString
                End If
            Next
        Catch ex As Exception
            Log.logEvent("Error Occured while Register the Version: " & ex.Message)
        End Try

        Return installedPackage
    End Function

    ''' <summary>
    ''' VersionInfoPath lies inside the folder handled here. FileUtil.setAccessControlToFolderorFile
    ''' is applied to the folder after Directory.CreateDirectory.
    ''' </summary>
    Public Shared Sub createIxneLiaDirInComAppData()
        ' Create directory \ProgramData\IxneLia.
        Dim ixneLiatFolder = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "IxneLia")
        If Not File.Exists(ixneLiatFolder) Then
            Directory.CreateDirectory(ixneLiatFolder)
            FileUtil.setAccessControlToFolderorFile(ixneLiatFolder)
        End If

    End Sub

#Region "Test Methods"
End Class

''' <summary>
''' NUnit fixture for version ranking and patch checks, and NUnit runs setUp before each test.
''' </summary>
<TestFixture()> _
Public Class UpdateAgentUtilTest
    Private applicationListFile As Byte()
    Private touchTypeVersionFile As Byte()
    Private slingShotVersionFile As Byte()

    <Test()> _
    Sub UpdateUpdateAgentFromApp()
        UpdateAgentUtil.updateUpdateAgentFromApp()
    End Sub

    <Test()> _
    Sub testIsPatchNeeded()
        Dim installed As String = "0.0.0"
        Dim patch As String = "0.0.1"
        Assert.IsTrue(UpdateAgentUtil.isPatchNeeded(installed, patch))

        patch = "0.0.0"
        installed = "0.1.0"
        ' The arguments are passed as (patch, installed) here, so installed "0.0.0" meets patch
        ' "0.1.0": the majors match and 0 < 1000000, so the result is True.
        Assert.IsTrue(UpdateAgentUtil.isPatchNeeded(patch, installed))

        installed = "0.0.0"
        patch = "0.1.1"
        Assert.IsTrue(UpdateAgentUtil.isPatchNeeded(installed, patch))

        patch = "0.0.0"
        installed = "1.0.0"
        ' The majors 0 and 1 differ, so the result is False whatever the ranking.
        Assert.IsFalse(UpdateAgentUtil.isPatchNeeded(patch, installed))
    End Sub

    <Test()> _
    Sub testCalculateLong()
        Dim version As Object
        Dim first As Long
        version = "0.0.0"
        first = UpdateAgentUtil.calculateLong(version)
        version = "0.0.1"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.0.0"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.0.1"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.0.0"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.1.0"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.0.0"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.1.1"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.0.0"
        first = UpdateAgentUtil.calculateLong(version)
        version = "2.0.0"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.1.1"
        first = UpdateAgentUtil.calculateLong(version)
        version = "2.2.2"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.0.101"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.0.102"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        version = "1.0.501"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.0.502"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        ' A build of 1000 still sits below the minor weight of 1,000,000, so the ordering holds.
        version = "1.0.1000"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.0.1001"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))
        version = "1.1.1000"
        first = UpdateAgentUtil.calculateLong(version)
        version = "1.1.1001"
        Assert.IsTrue(first < UpdateAgentUtil.calculateLong(version))

        Dim number As Decimal
        number = 9000000000
        version = "9.0.0"

        ' 9,000,000,000 is beyond the Integer range, which confirms the ranking is computed as a
        ' Long, and both sides are compared as Decimal.
        Assert.AreEqual(number, CDec(UpdateAgentUtil.calculateLong(version)))

    End Sub

    <SetUp()> _
    Sub setUp()
        ' Builds UTF-16 byte payloads shaped like the server lists: one application list and one
        ' version list per application, each line ending in CrLf. GetBytes adds no byte order
        ' mark.
        Dim ue As New UnicodeEncoding
        applicationListFile = ue.GetBytes("TouchType" & ControlChars.CrLf & "SlingShot2" & ControlChars.CrLf)
        touchTypeVersionFile = ue.GetBytes("1.2.0" & ControlChars.CrLf & "1.2.20" & ControlChars.CrLf)
        slingShotVersionFile = ue.GetBytes("1.2.0" & ControlChars.CrLf & "1.2.1" & ControlChars.CrLf)
    End Sub

#End Region

End Class

' Holds the program's settings as shared, lazily loaded properties, alongside a few registry
' values, service URLs, logging wrappers and a web-error dialog helper. The settings are backed by
' program.ini in a common application-data folder. Most getters check a private cache field, read
' the ini entry on first use, parse it with a fallback default and keep the result; most setters
' update the cache and write the ini entry straight back. String cache fields use the empty string
' to mean not yet loaded, integer ones use -1, the update mode uses Unknown and the time spans use
' separate read flags. Notification switches share one Hashtable cache keyed by setting name,
' reached through the indexed NotifySettings property, and getServerMessage combines the cluster
' URL setting with a page fetch.
Imports Microsoft.Win32

Imports System.IO
Imports IxneLia.SharedCode2
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' All members are Shared, so the class acts as one process-wide settings store with no
''' per-instance state.
''' </summary>
Public Class TheClient2

    ''' <summary>
    ''' Cached raw text of the string-backed settings. An empty value means the ini has not supplied
    ''' one yet, and because VB treats Nothing = "" as True, a missing ini key leaves the field
    ''' Nothing and the getter reads the file again on the next call.
    ''' </summary>
    Private Shared _userUserName As String
    Private Shared _userPassword As String
    Private Shared _catalogFolder As String
    Private Shared _hideOnMinimized As String
    Private Shared _showConsole As String
    Private Shared _startMinimized As String
    Private Shared _startAutomatically As String
    ''' <summary>
    ''' Parsed notification addresses; Nothing means the ini list has not been parsed yet.
    ''' </summary>
    Private Shared _notifyEmailAddresses As ArrayList
    Private Shared _autoCloseNotifyMsg As String
    ''' <summary>
    ''' Cached time spans; every TimeSpan is a valid setting, so the matching ...TSRead flags below,
    ''' not the spans themselves, record whether the ini has been read.
    ''' </summary>
    Private Shared _removeSentFromGridTS As TimeSpan
    Private Shared _removeDuplicateFromGridTS As TimeSpan
    Private Shared _removeReadErrorFromGridTS As TimeSpan
    Private Shared _removeSentFromGridManually As String
    Private Shared _removeDuplicateFromGridManually As String
    Private Shared _removeReadErrorFromGridManually As String
    Private Shared _autoPurgeVoiceFiles As String
    Private Shared _ignoreUpdateChecks As Boolean
    Private Shared _showExitWarning As String
    Private Shared _registrationName As String
    Private Shared _registrationCompany As String
    Private Shared _registrationIgnore As String

    ''' <summary>
    ''' Shared folder for all users' data; both the ini path and the fallback catalog folder are
    ''' built from it.
    ''' </summary>
    Public Shared localUserDirectory As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & "IxneLia\Slingshot2"
    ''' <summary>
    ''' Shared field initializers run in textual order, so this must stay below localUserDirectory
    ''' or the path would be built from Nothing and become just \program.ini.
    ''' </summary>
    Public Shared programIniFile As IniFile = New IniFile(localUserDirectory & "\program.ini")

    ''' <summary>
    ''' Returned unchanged by RecommededMaxLogFileSize; nothing in this class writes it.
    ''' </summary>
    Private Shared _recommededMaxLogFileSize As Integer = 1000

    ''' <summary>
    ''' Per-name cache for NotifySettings; a key is added the first time its setting is read or
    ''' written and is never removed.
    ''' </summary>
    Private Shared _notifySettings As Hashtable = New Hashtable
    ''' <summary>
    ''' -1 marks the timeout as not yet read; the purge age below uses the same convention.
    ''' </summary>
    Private Shared _notifyMsgTimeOut As Integer = -1
    ''' <summary>
    ''' Fallbacks used when an ini time-span entry is missing or cannot be parsed: 30 seconds, 3
    ''' minutes and 5 minutes.
    ''' </summary>
    Public Shared RemoveSentFromGridDefaultTS As New TimeSpan(0, 0, 30)
    Public Shared RemoveDuplicateFromGridDefaultTS As New TimeSpan(0, 3, 0)
    Public Shared RemoveReadErrorFromGridDefaultTS As New TimeSpan(0, 5, 0)
    ''' <summary>
    ''' Set True once the matching span has been loaded or assigned, after which its getter stops
    ''' reading the ini.
    ''' </summary>
    Private Shared _removeSentFromGridTSRead As Boolean = False
    Private Shared _removeDuplicateFromGridTSRead As Boolean = False
    Private Shared _removeReadErrorFromGridTSRead As Boolean = False
    Private Shared _purgeVoiceFilesAge As Integer = -1
    ''' <summary>
    ''' Nothing until the first ApplicationVersion read fills it from the assembly; a value assigned
    ''' through the property is returned instead.
    ''' </summary>
    Private Shared _applicationVersion As String = Nothing

    Private Shared _applicationName As String = Nothing
    ''' <summary>
    ''' Unknown is the not-loaded marker for UpdateInstallMode.
    ''' </summary>
    Private Shared _updateInstallMode As UpdateIntallModeType = UpdateIntallModeType.Unknown

    ''' <summary>
    ''' One-shot flag consumed by the ReloadHandlers getter.
    ''' </summary>
    Private Shared _reloadHandlers As Boolean = False

    '
    ' Get the application's version from this assembly.
    '
    Public Shared Property ApplicationVersion() As String
        Get
            ' The assembly version is looked up once and reused; assigning Nothing through the
            ' setter makes the next read look it up again.
            If _applicationVersion Is Nothing Then
                _applicationVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            End If
            Return _applicationVersion
        End Get
        Set(ByVal value As String)
            _applicationVersion = value
        End Set
    End Property

    '
    ' Get the application's name from this assembly.
    '
    Public Shared Property ApplicationName() As String
        Get
            If _applicationName Is Nothing Then
                ' Same lazy pattern as ApplicationVersion, using the simple assembly name.
                _applicationName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            End If
            Return _applicationName
        End Get
        Set(ByVal value As String)
            _applicationName = value
        End Set
    End Property

    ''' <summary>
    ''' Read-once flag: the getter returns the current value and then clears it, so after setting
    ''' True the first read returns True and every later read returns False until it is set again.
    ''' </summary>
    Public Shared Property ReloadHandlers() As Boolean
        Get
            Try
                Return _reloadHandlers
            Finally
                ' Finally runs after the return value has been taken, which is what lets the read
                ' consume the flag.
                _reloadHandlers = False
            End Try
        End Get
        Set(ByVal value As Boolean)
            _reloadHandlers = value
        End Set
    End Property

    ''' <summary>
    ''' Not cached: every access reads the Cluster section of the ini again and writes a log entry.
    ''' </summary>
    Public Shared ReadOnly Property TransClusterURL() As String
        Get
            Dim transUrl As String = programIniFile.getIniParameter("Cluster", "TransClusterURL")
            ' A missing key and an empty value are both treated as absent and replaced by the
            ' built-in default.
            If transUrl Is Nothing Then
                transUrl = ""
            End If
            If transUrl = "" Then
                transUrl = "http://cluster.example/cluster/cluster.jsp?current.service=transcription-1.2"
            End If
            ' Logged on each access, so every caller adds one log line per read.
            Log.logEvent("TransClusterURL: " & transUrl, LogFile.LogLevel.LOG_ESSENTIAL)
            Return transUrl
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as TransClusterURL with its own key and default, but without logging.
    ''' </summary>
    Public Shared ReadOnly Property JezebelClusterURL() As String
        Get
            Dim jezClusterUrl As String = programIniFile.getIniParameter("Cluster", "JezebelClusterURL")
            If jezClusterUrl Is Nothing Then
                jezClusterUrl = ""
            End If
            If jezClusterUrl = "" Then
                jezClusterUrl = "http://cluster.example/cluster/"
            End If
            Return jezClusterUrl
        End Get
    End Property


    Public Shared ReadOnly Property RecommededMaxLogFileSize() As Integer
        Get
            Return _recommededMaxLogFileSize
        End Get
    End Property

    ''' <summary>
    ''' Each Notify property is a named shortcut for NotifySettings with a fixed key, so they share
    ''' its caching, its Notification ini section and its False default.
    ''' </summary>
    Public Shared Property NotifyEmailOnCorrupt() As Boolean
        Get
            Return NotifySettings("emailOnCorrupt")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("emailOnCorrupt") = value
        End Set
    End Property

    Public Shared Property NotifyEmailOnDuplicate() As Boolean
        Get
            Return NotifySettings("emailOnDuplicate")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("emailOnDuplicate") = value
        End Set
    End Property

    Public Shared Property NotifyEmailOnCatalogPurged() As Boolean
        Get
            Return NotifySettings("emailOnCatalogPurged")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("emailOnCatalogPurged") = value
        End Set
    End Property

    Public Shared Property NotifyEmailOnVoicesPurged() As Boolean
        Get
            Return NotifySettings("emailOnVoicesPurged")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("emailOnVoicesPurged") = value
        End Set
    End Property

    Public Shared Property NotifyEmailOnVoiceSent() As Boolean
        Get
            Return NotifySettings("emailOnVoiceSent")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("emailOnVoiceSent") = value
        End Set
    End Property



    ''' <summary>
    ''' The Msg variants use the same mechanism as the Email ones, under msg-prefixed keys.
    ''' </summary>
    Public Shared Property NotifyMsgOnCorrupt() As Boolean
        Get
            Return NotifySettings("msgOnCorrupt")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnCorrupt") = value
        End Set
    End Property

    Public Shared Property NotifyMsgOnDuplicate() As Boolean
        Get
            Return NotifySettings("msgOnDuplicate")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnDuplicate") = value
        End Set
    End Property

    Public Shared Property NotifyMsgOnInetConnLost() As Boolean
        Get
            Return NotifySettings("msgOnInetConnLost")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnInetConnLost") = value
        End Set
    End Property

    Public Shared Property NotifyMsgOnInetConnReAcq() As Boolean
        Get
            Return NotifySettings("msgOnInetConnReAcq")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnInetConnReAcq") = value
        End Set
    End Property

    Public Shared Property NotifyMsgOnCatalogPurged() As Boolean
        Get
            Return NotifySettings("msgOnCatalogPurged")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnCatalogPurged") = value
        End Set
    End Property

    Public Shared Property NotifyMsgOnVoicesPurged() As Boolean
        Get
            Return NotifySettings("msgOnVoicesPurged")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnVoicesPurged") = value
        End Set
    End Property

    Public Shared Property NotifyMsgOnVoiceSent() As Boolean
        Get
            Return NotifySettings("msgOnVoiceSent")
        End Get
        Set(ByVal value As Boolean)
            NotifySettings("msgOnVoiceSent") = value
        End Set
    End Property

    ''' <summary>
    ''' Indexed by setting name. The first read of a name looks it up in the Notification section
    ''' and caches the parsed result; later reads come only from the cache, so an ini edit made
    ''' after that point is not seen.
    ''' </summary>
    Public Shared Property NotifySettings(ByVal setting As String) As Boolean
        Get
            ' CBool converts the boxed Boolean stored in the Hashtable back to a Boolean.
            If _notifySettings.Contains(setting) Then
                Return CBool(_notifySettings(setting))
            End If

            ' Holds the raw text for whichever setting name was passed in.
            Dim msgOnCorrupt As String = programIniFile.getIniParameter("Notification", setting)
            If Not (msgOnCorrupt Is Nothing) Then
                ' Accepts true in any letter case or 1; false, 0 and any other text such as yes
                ' all become False, so False is the default for every notification switch.
                If msgOnCorrupt.ToLower() = "true" OrElse msgOnCorrupt = "1" Then
                    _notifySettings.Add(setting, True)
                    Return True
                ElseIf msgOnCorrupt.ToLower() = "false" OrElse msgOnCorrupt = "0" Then
                    _notifySettings.Add(setting, False)
                    Return False
                Else
                    _notifySettings.Add(setting, False)
                    Return False
                End If
            End If
            ' A missing key is also cached as False, so the ini is consulted at most once per
            ' name.
            _notifySettings.Add(setting, False)
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Written as True or False, which the getter's case-insensitive comparison reads back
            ' correctly.
            programIniFile.setIniParameter("Notification", setting, value.ToString)
            ' Contains guards the Add, since Hashtable.Add throws on a key that already exists.
            If _notifySettings.Contains(setting) Then
                _notifySettings(setting) = value
            Else
                _notifySettings.Add(setting, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A missing entry defaults to 6, and text that is not a whole number also gives 6; this class
    ''' does not state the unit.
    ''' </summary>
    Public Shared Property NotifyMsgTimeOut() As Integer
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _notifyMsgTimeOut = -1 Then
                Dim notifyMsgTimeoutInt As String = programIniFile.getIniParameter("Notification", "NotifyMsgTimeOut")
                If notifyMsgTimeoutInt Is Nothing Then
                    notifyMsgTimeoutInt = "6"
                End If
                Try
                    ' Convert.ToInt32 throws on text such as 6s, which lands in the Catch; a
                    ' stored -1 parses but leaves the sentinel, so the ini is then reread on every
                    ' call.
                    _notifyMsgTimeOut = Convert.ToInt32(notifyMsgTimeoutInt)
                Catch ex As Exception
                    _notifyMsgTimeOut = 6
                End Try
            End If
            Return _notifyMsgTimeOut
        End Get
        Set(ByVal value As Integer)
            ' Assigning -1 puts the sentinel back, so later reads go to the file again.
            _notifyMsgTimeOut = value
            programIniFile.setIniParameter("Notification", "NotifyMsgTimeOut", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True: a missing entry or any text other than false or 0 enables auto-close.
    ''' </summary>
    Public Shared Property AutoCloseNotifyMsg() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _autoCloseNotifyMsg = "" Then
                ' Runs only while the cache is empty or Nothing; if the key is missing the field
                ' stays Nothing and this read repeats on each call.
                _autoCloseNotifyMsg = programIniFile.getIniParameter("Notification", "AutoCloseNotifyMsg")
            End If
            If Not (_autoCloseNotifyMsg Is Nothing) Then
                If _autoCloseNotifyMsg.ToLower() = "true" OrElse _autoCloseNotifyMsg = "1" Then
                    Return True
                ElseIf _autoCloseNotifyMsg.ToLower() = "false" OrElse _autoCloseNotifyMsg = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Caching the text True or False means later reads take the same parse path as values
            ' from the file.
            _autoCloseNotifyMsg = value.ToString
            programIniFile.setIniParameter("Notification", "AutoCloseNotifyMsg", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True like AutoCloseNotifyMsg; only false or 0 turn purging off.
    ''' </summary>
    Public Shared Property AutoPurgeVoiceFiles() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _autoPurgeVoiceFiles = "" Then
                _autoPurgeVoiceFiles = programIniFile.getIniParameter("Options", "AutoPurgeVoiceFiles")
            End If
            If Not (_autoPurgeVoiceFiles Is Nothing) Then
                If _autoPurgeVoiceFiles.ToLower() = "true" OrElse _autoPurgeVoiceFiles = "1" Then
                    Return True
                ElseIf _autoPurgeVoiceFiles.ToLower() = "false" OrElse _autoPurgeVoiceFiles = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _autoPurgeVoiceFiles = value.ToString
            programIniFile.setIniParameter("Options", "AutoPurgeVoiceFiles", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 30 when the entry is missing or not a whole number, with -1 as the unread
    ''' sentinel; the unit is not defined in this class.
    ''' </summary>
    Public Shared Property PurgeVoiceFilesAge() As Integer
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _purgeVoiceFilesAge = -1 Then
                Dim purgeVoiceFilesAgeInt As String = programIniFile.getIniParameter("Options", "PurgeVoiceFilesAge")
                If purgeVoiceFilesAgeInt Is Nothing Then
                    purgeVoiceFilesAgeInt = "30"
                End If
                Try
                    _purgeVoiceFilesAge = Convert.ToInt32(purgeVoiceFilesAgeInt)
                Catch ex As Exception
                    _purgeVoiceFilesAge = 30
                End Try
            End If
            Return _purgeVoiceFilesAge
        End Get
        Set(ByVal value As Integer)
            _purgeVoiceFilesAge = value
            programIniFile.setIniParameter("Options", "PurgeVoiceFilesAge", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Get/Set the setting for handling patch updates (automatic/notify)
    ''' If the value hasn't been read from the file, return the default (Notify)
    ''' </summary>
    Public Shared Property UpdateInstallMode() As UpdateIntallModeType
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _updateInstallMode = UpdateIntallModeType.Unknown Then
                ' Mapping: 1, auto or automatic in any case give Automatic; every other value,
                ' including 2, notify, blank text or a missing key, gives Notify. The setter
                ' writes the enum name, for example Automatic, which reads back through the
                ' lowercase check.
                Dim updateInstallModeStr As String = programIniFile.getIniParameter("Options", "UpdateInstallMode")
                If Not (updateInstallModeStr Is Nothing) Then
                    If updateInstallModeStr = "1" OrElse updateInstallModeStr.ToLower() = "auto" OrElse updateInstallModeStr.ToLower = "automatic" Then
                        _updateInstallMode = UpdateIntallModeType.Automatic
                    ElseIf updateInstallModeStr = "2" OrElse updateInstallModeStr.ToLower() = "notify" Then
                        _updateInstallMode = UpdateIntallModeType.Notify
                    Else
                        _updateInstallMode = UpdateIntallModeType.Notify
                    End If
                Else
                    _updateInstallMode = UpdateIntallModeType.Notify
                End If
            End If
            Return _updateInstallMode
        End Get
        Set(ByVal value As UpdateIntallModeType)
            ' Assigning Unknown stores the text Unknown; the next read sees the sentinel, rereads
            ' the ini and maps that text to Notify, so the getter never returns Unknown.
            _updateInstallMode = value
            programIniFile.setIniParameter("Options", "UpdateInstallMode", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Resolves the catalog folder, falling back to the catalog subfolder of localUserDirectory
    ''' when nothing is configured or the configured folder does not exist.
    ''' </summary>
    Public Shared Property CatalogFolder() As String
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _catalogFolder = "" Then
                _catalogFolder = programIniFile.getIniParameter("Catalog", "catalogFolder")
            End If
            ' The fallback is stored in the cache, so once it is chosen the ini is not read again
            ' for this property.
            If _catalogFolder Is Nothing OrElse _catalogFolder = "" Then
                _catalogFolder = localUserDirectory & "\catalog"
            Else
                ' Existence is checked on every read, so a configured folder that disappears while
                ' the program runs makes the next read switch to the fallback.
                If Not (System.IO.Directory.Exists(_catalogFolder)) Then
                    _catalogFolder = localUserDirectory & "\catalog"
                End If
            End If
            Return _catalogFolder
        End Get
        Set(ByVal value As String)
            ' Only the in-memory value changes and this setter writes no ini entry; assigning an
            ' empty string makes the next read go back to the ini.
            _catalogFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True when the entry is missing or unrecognised.
    ''' </summary>
    Public Shared Property ShowConsole() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _showConsole = "" Then
                _showConsole = programIniFile.getIniParameter("Options", "showConsole")
            End If
            If Not (_showConsole Is Nothing) Then
                If _showConsole.ToLower() = "true" OrElse _showConsole = "1" Then
                    Return True
                ElseIf _showConsole.ToLower() = "false" OrElse _showConsole = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _showConsole = value.ToString
            programIniFile.setIniParameter("Options", "showConsole", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the display options this defaults to False: only true or 1 enable it, and any other
    ''' text or a missing key gives False.
    ''' </summary>
    Public Shared Property StartAutomatically() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _startAutomatically = "" Then
                _startAutomatically = programIniFile.getIniParameter("Options", "StartAutomatically")
            End If
            If Not (_startAutomatically Is Nothing) Then
                If _startAutomatically.ToLower() = "true" OrElse _startAutomatically = "1" Then
                    Return True
                ElseIf _startAutomatically.ToLower() = "false" OrElse _startAutomatically = "0" Then
                    Return False
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _startAutomatically = value.ToString
            programIniFile.setIniParameter("Options", "StartAutomatically", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True like ShowConsole.
    ''' </summary>
    Public Shared Property HideOnMinimized() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _hideOnMinimized = "" Then
                _hideOnMinimized = programIniFile.getIniParameter("Options", "hideOnMinimized")
            End If
            If Not (_hideOnMinimized Is Nothing) Then
                If _hideOnMinimized.ToLower() = "true" OrElse _hideOnMinimized = "1" Then
                    Return True
                ElseIf _hideOnMinimized.ToLower() = "false" OrElse _hideOnMinimized = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _hideOnMinimized = value.ToString
            programIniFile.setIniParameter("Options", "hideOnMinimized", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Read from the registry through RegistryUtil rather than the ini; because an empty cache
    ''' means unread, an empty or missing registry value is looked up again on each read.
    ''' </summary>
    Public Shared Property RegistrationName() As String
        Get
            If _registrationName = "" Then
                _registrationName = RegistryUtil.GetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name")
            End If
            Return _registrationName
        End Get
        Set(ByVal value As String)
            ' Written under the LocalMachine hive, and the cache is updated only after that call
            ' returns, so if the write throws the cached name is left unchanged.
            RegistryUtil.SetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name", value, RegistryUtil.AccessType.LocalMachine)
            _registrationName = value
        End Set
    End Property
    ''' <summary>
    ''' Same registry pattern as RegistrationName, using the Company value.
    ''' </summary>
    Public Shared Property RegistrationCompany() As String
        Get
            If _registrationCompany = "" Then
                _registrationCompany = RegistryUtil.GetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company")
            End If
            Return _registrationCompany
        End Get
        Set(ByVal value As String)
            RegistryUtil.SetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company", value, RegistryUtil.AccessType.LocalMachine)
            _registrationCompany = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True when the entry is missing or unrecognised.
    ''' </summary>
    Public Shared Property ShowExitWarning() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _showExitWarning = "" Then
                _showExitWarning = programIniFile.getIniParameter("Options", "showExitWarning")
            End If
            If Not (_showExitWarning Is Nothing) Then
                If _showExitWarning.ToLower() = "true" OrElse _showExitWarning = "1" Then
                    Return True
                ElseIf _showExitWarning.ToLower() = "false" OrElse _showExitWarning = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _showExitWarning = value.ToString
            programIniFile.setIniParameter("Options", "showExitWarning", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Lives in the Registration section of the ini, not the registry used for name and company;
    ''' only true or 1 give True.
    ''' </summary>
    Public Shared Property RegistrationIgnore() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _registrationIgnore = "" Then
                _registrationIgnore = programIniFile.getIniParameter("Registration", "ignoreRegistration")
            End If
            If Not (_registrationIgnore Is Nothing) Then
                If _registrationIgnore.ToLower() = "true" OrElse _registrationIgnore = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            _registrationIgnore = value.ToString
            programIniFile.setIniParameter("Registration", "ignoreRegistration", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Only true or 1 give True; any other text or a missing key gives False.
    ''' </summary>
    Public Shared Property StartMinimized() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _startMinimized = "" Then
                _startMinimized = programIniFile.getIniParameter("Options", "startMinimized")
            End If
            If Not (_startMinimized Is Nothing) Then
                If _startMinimized.ToLower() = "true" OrElse _startMinimized = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            _startMinimized = value.ToString
            programIniFile.setIniParameter("Options", "startMinimized", value.ToString)
        End Set
    End Property

    Public Shared Property NotifyEmailAddressses() As ArrayList
        Get
            If _notifyEmailAddresses Is Nothing Then
                Dim strEmail As String
                Dim arrayEmails() As String
                ' The pattern is not anchored, so a piece passes if any part of it looks like an
                ' address, and the whole piece, leading spaces included, is stored.
                Dim email_regex As New Regex("\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*")
                Dim m As Match
                Dim delimStr As String = ";"
                Dim email As String = programIniFile.getIniParameter("Options", "notifyEmailAddresses")
                Try
                    ' Created before parsing, so when the key is missing and Split throws on
                    ' Nothing, the Catch leaves an empty list rather than Nothing, and later reads
                    ' return that list without rereading the ini.
                    _notifyEmailAddresses = ArrayList.Synchronized(New ArrayList())

                    arrayEmails = email.Split(delimStr.ToCharArray)
                    For Each strEmail In arrayEmails
                        m = email_regex.Match(strEmail)
                        If m.Success Then
                            _notifyEmailAddresses.Add(strEmail)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

            Return _notifyEmailAddresses
        End Get
        Set(ByVal value As ArrayList)
            ' The given list is stored as passed, without the synchronized wrapper the getter
            ' uses.
            _notifyEmailAddresses = value

            Dim i As Integer
            Dim email As String = Nothing
            For i = 0 To _notifyEmailAddresses.Count - 1
                email = email & CStr(_notifyEmailAddresses(i))
                If i <> _notifyEmailAddresses.Count - 1 Then
                    email = email & ";"
                End If
            Next

            programIniFile.setIniParameter("Options", "notifyEmailAddresses", email)
        End Set
    End Property

    ''' <summary>
    ''' Reads min;sec text from the ini once; the setter writes the same format, so values
    ''' round-trip at whole-second precision.
    ''' </summary>
    Public Shared Property RemoveReadErrorFromGridTS() As TimeSpan
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _removeReadErrorFromGridTSRead Then
                Return _removeReadErrorFromGridTS
            End If

            Dim strTempValue As String = programIniFile.getIniParameter("Options", "removeReadErrorFromGridTS")

            Dim arrayStrValues() As String
            Dim strMin As String
            Dim strSec As String
            Dim delimStr As String = ";"
            Dim chDelimiter() As Char = delimStr.ToCharArray
            Try
                ' A missing key makes Split throw on Nothing, and text without a semicolon fails
                ' at index 1; both, and any non-numeric part, fall back to five minutes, while
                ' parts after the second are ignored. Example: 2;30 gives 2 min 30 s, and 90;0
                ' gives 1 h 30 min because the constructor carries minutes into hours.
                arrayStrValues = strTempValue.Split(chDelimiter)
                strMin = arrayStrValues(0)
                strSec = arrayStrValues(1)
                _removeReadErrorFromGridTS = New TimeSpan(0, Convert.ToInt32(strMin), Convert.ToInt32(strSec))
            Catch ex As Exception
                _removeReadErrorFromGridTS = RemoveReadErrorFromGridDefaultTS
            End Try

            ' Set even after a fallback, so a bad entry is parsed only once per run.
            _removeReadErrorFromGridTSRead = True

            Return _removeReadErrorFromGridTS

        End Get
        Set(ByVal value As TimeSpan)
            _removeReadErrorFromGridTS = value
            ' The total whole minutes and the Seconds part are written, so hours are kept as
            ' minutes; 1 h 5 min is stored as "65;0".
            programIniFile.setIniParameter("Options", "removeReadErrorFromGridTS", CInt(Math.Truncate(value.TotalMinutes)) & ";" & value.Seconds)
            _removeReadErrorFromGridTSRead = True
        End Set
    End Property
    ''' <summary>
    ''' Same min;sec format and one-time read as RemoveReadErrorFromGridTS, with a 30-second
    ''' fallback.
    ''' </summary>
    Public Shared Property RemoveSentFromGridTS() As TimeSpan
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _removeSentFromGridTSRead Then
                Return _removeSentFromGridTS
            End If

            Dim strTempValue As String = programIniFile.getIniParameter("Options", "removeSentFromGridTS")

            Dim arrayStrValues() As String
            Dim strMin As String
            Dim strSec As String
            Dim delimStr As String = ";"
            Dim chDelimiter() As Char = delimStr.ToCharArray
            Try
                arrayStrValues = strTempValue.Split(chDelimiter)
                strMin = arrayStrValues(0)
                strSec = arrayStrValues(1)
                _removeSentFromGridTS = New TimeSpan(0, Convert.ToInt32(strMin), Convert.ToInt32(strSec))
            Catch ex As Exception
                _removeSentFromGridTS = RemoveSentFromGridDefaultTS
            End Try

            _removeSentFromGridTSRead = True

            Return _removeSentFromGridTS

        End Get
        Set(ByVal value As TimeSpan)
            _removeSentFromGridTS = value
            ' Fractions of a second are dropped: 45.7 seconds has TotalMinutes 0.76 and Seconds
            ' 45, so it is written as 0;45.
            programIniFile.setIniParameter("Options", "removeSentFromGridTS", CInt(Math.Truncate(value.TotalMinutes)) & ";" & value.Seconds)
            _removeSentFromGridTSRead = True
        End Set
    End Property
    ''' <summary>
    ''' Same pattern again, with a three-minute fallback.
    ''' </summary>
    Public Shared Property RemoveDuplicateFromGridTS() As TimeSpan
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _removeDuplicateFromGridTSRead Then
                Return _removeDuplicateFromGridTS
            End If

            Dim strTempValue As String = programIniFile.getIniParameter("Options", "removeDuplicateFromGridTS")

            Dim arrayStrValues() As String
            Dim strMin As String
            Dim strSec As String
            Dim delimStr As String = ";"
            Dim chDelimiter() As Char = delimStr.ToCharArray
            Try
                arrayStrValues = strTempValue.Split(chDelimiter)
                strMin = arrayStrValues(0)
                strSec = arrayStrValues(1)
                _removeDuplicateFromGridTS = New TimeSpan(0, Convert.ToInt32(strMin), Convert.ToInt32(strSec))
            Catch ex As Exception
                _removeDuplicateFromGridTS = RemoveDuplicateFromGridDefaultTS
            End Try

            _removeDuplicateFromGridTSRead = True

            Return _removeDuplicateFromGridTS

        End Get
        Set(ByVal value As TimeSpan)
            _removeDuplicateFromGridTS = value
            ' Writes whole minutes, hours included, plus the seconds part; 2 min 5 s becomes 2;5.
            programIniFile.setIniParameter("Options", "removeDuplicateFromGridTS", CInt(Math.Truncate(value.TotalMinutes)) & ";" & value.Seconds)
            _removeDuplicateFromGridTSRead = True
        End Set
    End Property

    ''' <summary>
    ''' Only true or 1 give True; a missing key or other text gives False. The ini key
    ''' removeReadErrorManually is shorter than the property name.
    ''' </summary>
    Public Shared Property RemoveReadErrorFromGridManually() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _removeReadErrorFromGridManually = "" Then
                _removeReadErrorFromGridManually = programIniFile.getIniParameter("Options", "removeReadErrorManually")
            End If
            If Not (_removeReadErrorFromGridManually Is Nothing) Then
                If _removeReadErrorFromGridManually.ToLower() = "true" OrElse _removeReadErrorFromGridManually = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            _removeReadErrorFromGridManually = value.ToString
            programIniFile.setIniParameter("Options", "removeReadErrorManually", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Same parsing as RemoveReadErrorFromGridManually, stored under removeDuplicateManually.
    ''' </summary>
    Public Shared Property RemoveDuplicateFromGridManually() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _removeDuplicateFromGridManually = "" Then
                _removeDuplicateFromGridManually = programIniFile.getIniParameter("Options", "removeDuplicateManually")
            End If
            If Not (_removeDuplicateFromGridManually Is Nothing) Then
                If _removeDuplicateFromGridManually.ToLower() = "true" OrElse _removeDuplicateFromGridManually = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            _removeDuplicateFromGridManually = value.ToString
            programIniFile.setIniParameter("Options", "removeDuplicateManually", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Same parsing again, stored under removeSentManually.
    ''' </summary>
    Public Shared Property RemoveSentFromGridManually() As Boolean
        Get
            'If the value has not been read in yet then read it from the file else use the stored value for subsequent reads
            If _removeSentFromGridManually = "" Then
                _removeSentFromGridManually = programIniFile.getIniParameter("Options", "removeSentManually")
            End If
            If Not (_removeSentFromGridManually Is Nothing) Then
                If _removeSentFromGridManually.ToLower() = "true" OrElse _removeSentFromGridManually = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            _removeSentFromGridManually = value.ToString
            programIniFile.setIniParameter("Options", "removeSentManually", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Held only in memory with no ini key, so it starts False on each run.
    ''' </summary>
    Public Shared Overloads Property IgnoreUpdateChecks() As Boolean
        Get
            Return _ignoreUpdateChecks
        End Get
        Set(ByVal value As Boolean)
            _ignoreUpdateChecks = value
        End Set
    End Property

    ''' <summary>
    ''' Direct pass-throughs to the shared ini file for keys without a dedicated property; they
    ''' bypass every cache here, so writing a key that a property has already cached does not change
    ''' that property's cached value.
    ''' </summary>
    Public Shared Overloads Function getINIParameter(ByVal section As String, ByVal param As String) As String
        Return programIniFile.getIniParameter(section, param)
    End Function

    Public Shared Overloads Sub setINIParameter(ByVal section As String, ByVal param As String, ByVal value As String)
        programIniFile.setIniParameter(section, param, value)
    End Sub

    ''' <summary>
    ''' Unknown doubles as the not-loaded marker for UpdateInstallMode.
    ''' </summary>
    Public Enum UpdateIntallModeType
        Unknown
        Automatic
        Notify
    End Enum

    ''''''''''''''display web exception error''''''''''''''''''''''''''''''''''''
    Public Shared Sub displayWebError(ByVal we As Net.WebException, ByVal heading As String)
        ' Starts as Nothing; VB string concatenation treats it as empty, so the first += yields
        ' just the appended text.
        Dim msgTemp As String = Nothing
        Dim wes As Net.WebExceptionStatus
        'Get the most specific error message about the error
        Dim inner As Net.WebException
        wes = we.Status
        ' Walks the chain of nested WebExceptions so the message is chosen from the innermost
        ' one's status; the loop stops at the first inner exception of another type.
        inner = TryCast(we.InnerException, Net.WebException)
        Do While inner IsNot Nothing
            wes = inner.Status
            inner = TryCast(inner.InnerException, Net.WebException)
        Loop
        ' ConnectFailure and RequestCanceled are treated as being offline, send, receive and
        ' closed-connection failures as a dropped connection, and a name-resolution failure gets
        ' its own explanation; any other status falls through to a generic text.
        Select Case wes
            Case WebExceptionStatus.ConnectFailure, WebExceptionStatus.RequestCanceled
                msgTemp += "It appears you are not connected to the Internet. Please make sure you are connected to the Internet before continuing to use Touch Type."
                msgTemp += vbNewLine
                msgTemp += vbNewLine

            Case WebExceptionStatus.SendFailure, WebExceptionStatus.ReceiveFailure, WebExceptionStatus.ConnectionClosed
                msgTemp += "It appears your Internet connection was not available while performing the transaction.  Please try again. " + vbNewLine + vbNewLine + _
                "If this problem persits, make sure you are still connected to the Internet before you continue."
                msgTemp += vbNewLine
                msgTemp += vbNewLine

            Case WebExceptionStatus.NameResolutionFailure
                msgTemp += "We were unable to resolve the server address. This error might be caused by one of the following:" + vbNewLine + _
                "1. You are not connected to the Internet.  Make sure your Internet connection is active." + vbNewLine + _
               "2. Your DNS settings are not configured correctly or the DNS server you are using is unavailable.  Contact your Network Administrator or your Internet Service Provider (ISP) about this problem."
                msgTemp += vbNewLine
                msgTemp += vbNewLine

            Case Else
                ' This branch appends the outer exception's status, which can differ from the
                ' innermost status used by the Select.
                msgTemp &= "Unable to establish a connection with the server. Please make sure you are still connected to the Internet before you continue. " + we.Status.ToString
                msgTemp += vbNewLine
                msgTemp += vbNewLine

        End Select
        ' The log records the outer exception's message, status name and numeric value and its
        ' stack trace, whatever text the dialog shows.
        Log.logEvent("WEB EXCEPTION ERROR :: " & we.Message & vbNewLine & "Status: " & we.Status.ToString & "(" & CInt(we.Status) & ")" & vbNewLine & we.StackTrace(), LogFile.LogLevel.LOG_ESSENTIAL)
        ' MsgBox is modal, so the caller waits here until the user closes it.
        MsgBox(msgTemp, MsgBoxStyle.Exclamation, heading)
    End Sub

    Public Shared Sub SentAlertEmail(ByVal subject As String, ByVal message As String)
    End Sub

    ''' <summary>
    ''' Thin wrappers that fix the log level passed to Log.logEvent.
    ''' </summary>
    Public Shared Sub logVerbose(ByVal msg As String)
        Log.logEvent(msg, LogFile.LogLevel.LOG_VERBOSE)
    End Sub

    Public Shared Sub logEssential(ByVal msg As String)
        Log.logEvent(msg, LogFile.LogLevel.LOG_ESSENTIAL)
    End Sub

    ''' <summary>
    ''' Fetches text from TransClusterURL, which rereads the ini and logs on this call; a Nothing
    ''' result becomes an empty string, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function getServerMessage() As String
        ' Debug.WriteLine emits only in builds where the DEBUG symbol is defined.
        Debug.WriteLine("in transclient.getServerMessage()")
        Dim SERVER_MESSAGE As String = WebUtil.GetHTTPPage(TransClusterURL, 5000)


        If SERVER_MESSAGE Is Nothing Then
            SERVER_MESSAGE = ""
        End If
        Return SERVER_MESSAGE
    End Function

End Class

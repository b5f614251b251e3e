' Holds the client's process-wide settings and its error and notification display routines, all as
' shared members. Most settings load lazily from program.ini in a machine-wide application data
' folder, cache the parsed value in a shared field, and on set update both the cache and the ini.
' The registration name and company use the registry instead. Boolean settings accept "true" (any
' case) or "1" and "false" or "0", and each property picks its own default for missing or
' unrecognised text. The error routines always log the full text first, then choose a web-error
' box, a plain box, a warning box or the FormError dialog from the exception's exact type or that
' of its direct inner exception.
Imports IxneLia

Public Class TheClient

    ''' <summary>
    ''' Unknown (0) is the cached UpdateInstallMode's "not loaded yet" marker. A load from the ini
    ''' only ever stores Automatic or Notify. Setting Unknown writes the text "Unknown" to the ini,
    ''' and the next read maps that unrecognised text to Notify.
    ''' </summary>
    Public Enum UpdateIntallModeType
        Unknown = 0
        Automatic = 1
        Notify = 2
    End Enum

    ''' <summary>
    ''' Read from the ini on every access, not cached, so an edited ini takes effect on the next
    ''' call. A missing or empty key falls back to the built-in address. Each access writes the
    ''' resolved address to the log, including the access made by getServerMessage.
    ''' </summary>
    Public Shared ReadOnly Property TransClusterURL() As String
        Get

            Dim temp As String
            temp = programIniFile.getIniParameter("Cluster", "TransClusterURL")

            If (temp Is Nothing) Then temp = ""

            If temp = "" Then
                temp = "http://cluster.example/cluster/cluster.jsp?current.service=transcription-1.2"
            End If

            SharedCode2.Log.logEvent("TransClusterURL: " & temp)

            Return temp
        End Get
    End Property


    ''' <summary>
    ''' Same lookup and fallback as TransClusterURL: read from the ini on every call and not cached.
    ''' This one writes no log entry.
    ''' </summary>
    Public Shared ReadOnly Property JezebelClusterURL() As String
        Get

            Dim temp As String
            temp = programIniFile.getIniParameter("Cluster", "JezebelClusterURL")

            If (temp Is Nothing) Then temp = ""

            If temp = "" Then
                temp = "http://cluster.example/cluster/"
            End If

            Return temp
        End Get
    End Property


    Private Shared _userUserName As String
    Private Shared _userPassword As String

    ''' <summary>
    ''' A fixed value with no setter and no ini key, so it can only change in code.
    ''' </summary>
    Private Shared _recommededMaxLogFileSize As Integer = 1000
    Public Shared ReadOnly Property RecommededMaxLogFileSize() As Integer
        Get
            Return _recommededMaxLogFileSize
        End Get
    End Property

    ''' <summary>
    ''' CommonApplicationData is shared by every user on the machine, so the ini and the default
    ''' catalog folder are per machine rather than per user.
    ''' </summary>
    Public Shared localUserDirectory As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\IxneLia\Slingshot2"
    ''' <summary>
    ''' Must stay below localUserDirectory because shared field initializers run in declaration
    ''' order. Moved above it, this path would be built while the folder string is still Nothing and
    ''' would point at "\program.ini".
    ''' </summary>
    Public Shared programIniFile As New SharedCode2.IniFile(localUserDirectory & "\program.ini")

    ''' <summary>
    ''' This and the following Notify* properties are thin wrappers over NotifySettings. The quoted
    ''' string is the exact key used in the ini's Notification section, so renaming it orphans any
    ''' value already saved under the old key.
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
    ''' The msg* keys share the same Notification section and the same cache as the email* keys.
    ''' They differ from those only by their key prefix.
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
    ''' Per-key cache of parsed notification flags. Once a key has been read or set, later reads of
    ''' it never consult the ini again during this run.
    ''' </summary>
    Private Shared _notifySettings As New Hashtable
    ''' <summary>
    ''' The getter checks the cache, otherwise reads the Notification section. "true" in any case or
    ''' "1" gives True. Anything else, including a missing key or text such as "yes", gives False,
    ''' and the result is cached either way. The setter writes "True" or "False" through
    ''' Boolean.ToString, which the getter's ToLower check matches on a later run.
    ''' </summary>
    Public Shared Property NotifySettings(ByVal setting As String) As Boolean
        Get
            If _notifySettings.Contains(setting) Then Return CBool(_notifySettings(setting))
            Dim tempb As String
            tempb = programIniFile.getIniParameter("Notification", setting)
            If Not tempb Is Nothing Then
                ' ToLower makes "TRUE" and "True" both match, while the numeric forms must be
                ' exactly "1" or "0".
                If tempb.ToLower = "true" Or tempb = "1" Then
                    _notifySettings.Add(setting, True)
                    Return True
                ElseIf tempb.ToLower = "false" Or tempb = "0" Then
                    _notifySettings.Add(setting, False)
                    Return False
                Else
                    _notifySettings.Add(setting, False)
                    Return False
                End If
            Else
                _notifySettings.Add(setting, False)
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' The ini is written before the cache. If the write throws, the cached value is left
            ' as it was.
            programIniFile.setIniParameter("Notification", setting, Value.ToString())
            ' Hashtable.Add throws on a key that already exists, so an existing entry is
            ' overwritten through the indexer instead.
            If _notifySettings.Contains(setting) Then
                _notifySettings(setting) = Value
            Else
                _notifySettings.Add(setting, Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' -1 marks "not loaded". A value of -1 stored in the ini is indistinguishable from that
    ''' marker, so it is re-read from the ini on every access.
    ''' </summary>
    Private Shared _notifyMsgTimeOut As Integer = -1
    Public Shared Property NotifyMsgTimeOut() As Integer
        Get
            ' A missing key becomes "6". Text that Convert.ToInt32 rejects, such as "abc" or "",
            ' throws and also ends as 6. DisplayNotification hands the result to the dialog as its
            ' auto-close start value.
            If _notifyMsgTimeOut = -1 Then
                Dim tempb As String
                tempb = programIniFile.getIniParameter("Notification", "NotifyMsgTimeOut")
                If tempb Is Nothing Then
                    tempb = "6"
                End If
                Try
                    _notifyMsgTimeOut = System.Convert.ToInt32(tempb)
                Catch ex As Exception
                    _notifyMsgTimeOut = 6
                End Try
            End If
            Return _notifyMsgTimeOut
        End Get
        Set(ByVal value As Integer)
            _notifyMsgTimeOut = value
            programIniFile.setIniParameter("Notification", "NotifyMsgTimeOut", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Cached as raw text rather than as a Boolean. Because VB treats Nothing as equal to "", a key
    ''' missing from the ini leaves the field Nothing, and the ini is read again on every call until
    ''' the setter stores "True" or "False".
    ''' </summary>
    Private Shared _autoCloseNotifyMsg As String
    Public Shared Property AutoCloseNotifyMsg() As Boolean
        Get
            If _autoCloseNotifyMsg = "" Then
                _autoCloseNotifyMsg = TheClient.programIniFile.getIniParameter("Notification", "AutoCloseNotifyMsg")
            End If
            ' Defaults to on. Only "false" or "0" disables auto-close, and a missing key or text
            ' such as "maybe" returns True.
            If Not _autoCloseNotifyMsg Is Nothing Then
                If _autoCloseNotifyMsg.ToLower = "true" Or _autoCloseNotifyMsg = "1" Then
                    Return True
                ElseIf _autoCloseNotifyMsg.ToLower = "false" Or _autoCloseNotifyMsg = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _autoCloseNotifyMsg = value.ToString()
            programIniFile.setIniParameter("Notification", "AutoCloseNotifyMsg", value.ToString())
        End Set
    End Property


    ''' <summary>
    ''' Same cached-text pattern as AutoCloseNotifyMsg, in the Options section, defaulting to True
    ''' for missing or unrecognised values.
    ''' </summary>
    Private Shared _autoPurgeVoiceFiles As String
    Public Shared Property AutoPurgeVoiceFiles() As Boolean
        Get
            If _autoPurgeVoiceFiles = "" Then _autoPurgeVoiceFiles = programIniFile.getIniParameter("Options", "AutoPurgeVoiceFiles")
            If Not _autoPurgeVoiceFiles Is Nothing Then
                If _autoPurgeVoiceFiles.ToLower = "true" Or _autoPurgeVoiceFiles = "1" Then
                    Return True
                ElseIf _autoPurgeVoiceFiles.ToLower = "false" Or _autoPurgeVoiceFiles = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _autoPurgeVoiceFiles = value.ToString()
            programIniFile.setIniParameter("Options", "AutoPurgeVoiceFiles", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Uses the same -1 "not loaded" marker as NotifyMsgTimeOut. A missing key or unparsable text
    ''' yields 30.
    ''' </summary>
    Private Shared _purgeVoiceFilesAge As Integer = -1
    Public Shared Property PurgeVoiceFilesAge() As Integer
        Get
            If _purgeVoiceFilesAge = -1 Then
                Dim tempb As String
                tempb = programIniFile.getIniParameter("Options", "PurgeVoiceFilesAge")
                If tempb Is Nothing Then
                    tempb = "30"
                End If
                Try
                    _purgeVoiceFilesAge = System.Convert.ToInt32(tempb)
                Catch ex As Exception
                    _purgeVoiceFilesAge = 30
                End Try
            End If
            Return _purgeVoiceFilesAge
        End Get
        Set(ByVal value As Integer)
            _purgeVoiceFilesAge = value
            programIniFile.setIniParameter("Options", "PurgeVoiceFilesAge", value.ToString())
        End Set
    End Property

    Private Shared _updateInstallMode As UpdateIntallModeType = UpdateIntallModeType.Unknown
    ''' <summary>
    ''' "1", "auto" or "automatic" (any case) select Automatic. Every other value, including "2",
    ''' "notify", a missing key or a typo, selects Notify. The setter writes the enum name, e.g.
    ''' "Automatic", which this getter reads back correctly through ToLower.
    ''' </summary>
    Public Shared Property UpdateInstallMode() As UpdateIntallModeType
        Get
            If _updateInstallMode = UpdateIntallModeType.Unknown Then
                Dim tempb As String
                tempb = programIniFile.getIniParameter("Options", "UpdateInstallMode")
                If Not tempb Is Nothing Then
                    If tempb = "1" OrElse tempb.ToLower = "auto" OrElse tempb.ToLower = "automatic" Then
                        _updateInstallMode = UpdateIntallModeType.Automatic
                    ElseIf tempb = "2" OrElse tempb.ToLower = "notify" Then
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
            _updateInstallMode = value
            programIniFile.setIniParameter("Options", "UpdateInstallMode", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Returns the ini folder only while that directory exists. If the key is missing or empty, or
    ''' the directory is absent, it returns localUserDirectory\catalog instead, and does not create
    ''' that folder. The existence check repeats on each call once the field holds a path, so a
    ''' folder deleted mid-run switches reads to the default. The setter saves any path unchecked,
    ''' and the next read replaces a non-existent one with the default while the ini keeps the set
    ''' value.
    ''' </summary>
    Private Shared _catalogFolder As String
    Public Shared Property CatalogFolder() As String
        Get
            If _catalogFolder = "" Then _catalogFolder = programIniFile.getIniParameter("Catalog", "catalogFolder")
            If (_catalogFolder Is Nothing) OrElse _catalogFolder = "" Then
                _catalogFolder = localUserDirectory & "\catalog"
            Else
                If Not IO.Directory.Exists(_catalogFolder) Then
                    _catalogFolder = localUserDirectory & "\catalog"
                End If
            End If
            Return _catalogFolder
        End Get
        Set(ByVal value As String)
            _catalogFolder = value
            programIniFile.setIniParameter("Catalog", "catalogFolder", value)
        End Set
    End Property

    ''' <summary>
    ''' Cached-text Boolean in Options. A missing or unrecognised value returns True.
    ''' </summary>
    Private Shared _showConsole As String
    Public Shared Property ShowConsole() As Boolean
        Get
            If _showConsole = "" Then _showConsole = programIniFile.getIniParameter("Options", "showConsole")
            If Not _showConsole Is Nothing Then
                If _showConsole.ToLower = "true" Or _showConsole = "1" Then
                    Return True
                ElseIf _showConsole.ToLower = "false" Or _showConsole = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _showConsole = value.ToString()
            programIniFile.setIniParameter("Options", "showConsole", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Unlike most neighbours, this one defaults to False: only "true" or "1" returns True.
    ''' </summary>
    Private Shared _startAutomatically As String
    Public Shared Property StartAutomatically() As Boolean
        Get
            If _startAutomatically = "" Then _startAutomatically = programIniFile.getIniParameter("Options", "StartAutomatically")
            If Not _startAutomatically Is Nothing Then
                If _startAutomatically.ToLower = "true" Or _startAutomatically = "1" Then
                    Return True
                ElseIf _startAutomatically.ToLower = "false" Or _startAutomatically = "0" Then
                    Return False
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _startAutomatically = value.ToString()
            programIniFile.setIniParameter("Options", "StartAutomatically", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True for missing or unrecognised text, like ShowConsole.
    ''' </summary>
    Private Shared _hideOnMinimized As String
    Public Shared Property HideOnMinimized() As Boolean
        Get
            If _hideOnMinimized = "" Then _hideOnMinimized = programIniFile.getIniParameter("Options", "hideOnMinimized")
            If Not _hideOnMinimized Is Nothing Then
                If _hideOnMinimized.ToLower = "true" Or _hideOnMinimized = "1" Then
                    Return True
                ElseIf _hideOnMinimized.ToLower = "false" Or _hideOnMinimized = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _hideOnMinimized = value.ToString()
            programIniFile.setIniParameter("Options", "hideOnMinimized", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Reads the registration key through the shared registry helper rather than the ini. An empty
    ''' result leaves the field equal to "", so the registry is queried again on each read. The
    ''' setter writes the registry before the cache, so a failed write leaves the cache unchanged.
    ''' </summary>
    Private Shared _registrationName As String
    Public Shared Property RegistrationName() As String
        Get
            If _registrationName = "" Then _registrationName = SharedCode2.RegistryUtil.GetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name")
            Return _registrationName
        End Get
        Set(ByVal value As String)
            SharedCode2.RegistryUtil.SetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name", value)
            _registrationName = value
        End Set
    End Property

    ''' <summary>
    ''' Same registry pattern as RegistrationName, under the "Company" value of the same key.
    ''' </summary>
    Private Shared _registrationCompany As String
    Public Shared Property RegistrationCompany() As String
        Get
            If _registrationCompany = "" Then _registrationCompany = SharedCode2.RegistryUtil.GetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company")
            Return _registrationCompany
        End Get
        Set(ByVal value As String)
            SharedCode2.RegistryUtil.SetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company", value)
            _registrationCompany = value
        End Set
    End Property

    ''' <summary>
    ''' Cached-text Boolean in Options that defaults to True when missing or unrecognised.
    ''' </summary>
    Private Shared _showExitWarning As String
    Public Shared Property ShowExitWarning() As Boolean
        Get
            If _showExitWarning = "" Then _showExitWarning = programIniFile.getIniParameter("Options", "showExitWarning")
            If Not _showExitWarning Is Nothing Then
                If _showExitWarning.ToLower = "true" Or _showExitWarning = "1" Then
                    Return True
                ElseIf _showExitWarning.ToLower = "false" Or _showExitWarning = "0" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _showExitWarning = value.ToString()
            programIniFile.setIniParameter("Options", "showExitWarning", value.ToString())
        End Set
    End Property


    Private Shared _registrationIgnore As String
    ''' <summary>
    ''' Lives in the Registration section under the key "ignoreRegistration". Only "true" or "1"
    ''' returns True, and every other value, including "0", returns False.
    ''' </summary>
    Public Shared Property RegistrationIgnore() As Boolean
        Get
            If _registrationIgnore = "" Then _registrationIgnore = programIniFile.getIniParameter("Registration", "ignoreRegistration")
            If Not _registrationIgnore Is Nothing Then
                If _registrationIgnore.ToLower = "true" Or _registrationIgnore = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _registrationIgnore = value.ToString()
            programIniFile.setIniParameter("Registration", "ignoreRegistration", value.ToString())
        End Set
    End Property

    Private Shared _startMinimized As String
    ''' <summary>
    ''' Only "true" or "1" returns True, and anything else returns False.
    ''' </summary>
    Public Shared Property StartMinimized() As Boolean
        Get
            If _startMinimized = "" Then _startMinimized = programIniFile.getIniParameter("Options", "startMinimized")
            If Not _startMinimized Is Nothing Then
                If _startMinimized.ToLower = "true" Or _startMinimized = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _startMinimized = value.ToString()
            programIniFile.setIniParameter("Options", "startMinimized", value.ToString())
        End Set
    End Property

    Private Shared _notifyEmailAddresses As ArrayList
    Public Shared Property NotifyEmailAddressses() As ArrayList
        Get
            If _notifyEmailAddresses Is Nothing Then
                Dim temp As String
                temp = programIniFile.getIniParameter("Options", "notifyEmailAddresses")

                Dim email As String
                Dim splitEmails As String() = Nothing
                Dim Regex As System.Text.RegularExpressions.Regex _
                    = New System.Text.RegularExpressions.Regex("\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*")
                Dim match As System.Text.RegularExpressions.Match
                Dim delimStr = ";"

                Try
                    ' The synchronized wrapper is created before the parse. A parse failure
                    ' therefore still leaves a non-null list, which stops the getter from
                    ' retrying.
                    _notifyEmailAddresses = ArrayList.Synchronized(New ArrayList)
                    splitEmails = temp.Split(delimStr.ToCharArray())
                    For Each email In splitEmails
                        match = Regex.Match(email)
                        If match.Success Then
                            _notifyEmailAddresses.Add(email)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            Return _notifyEmailAddresses
        End Get
        Set(ByVal value As ArrayList)
            _notifyEmailAddresses = value
            Dim i As Integer
            Dim email As String = Nothing
            For i = 0 To _notifyEmailAddresses.Count() - 1
                email += CStr(_notifyEmailAddresses(i))
                If (i <> _notifyEmailAddresses.Count - 1) Then email += ";"
            Next
            programIniFile.setIniParameter("Options", "notifyEmailAddresses", email)
        End Set
    End Property


    ''' <summary>
    ''' Direct ini access for keys without a dedicated property. It bypasses the shared caches, so a
    ''' key changed here is not seen by a property that has already cached it until the next run.
    ''' </summary>
    Public Shared Function getINIParameter(ByVal section As String, ByVal param As String) As String
        Return programIniFile.getIniParameter(section, param)
    End Function

    Public Shared Sub setINIParameter(ByVal section As String, ByVal param As String, ByVal value As String)
        programIniFile.setIniParameter(section, param, value)
    End Sub

    ''' <summary>
    ''' A separate "read" flag is needed because TimeSpan has no null, and a zero span is a
    ''' legitimate setting.
    ''' </summary>
    Private Shared _removeReadErrorFromGridTSRead As Boolean = False
    Private Shared _removeReadErrorFromGridTS As TimeSpan
    ''' <summary>
    ''' Stored in the ini as "minutes;seconds", with the whole span counted in minutes, so 1:02:05
    ''' is saved as "62;5". A
    ''' missing key, a non-numeric part or fewer than two parts gives the default, and parts after
    ''' the second are ignored.
    ''' </summary>
    Public Shared Property RemoveReadErrorFromGridTS() As TimeSpan
        Get
            If _removeReadErrorFromGridTSRead Then Return _removeReadErrorFromGridTS
            Dim temp As String
            temp = programIniFile.getIniParameter("Options", "removeReadErrorFromGridTS")
            Dim min, sec As String
            Dim splitVals As String() = Nothing
            Dim delimStr = ";"
            Try
                ' A missing key makes temp Nothing, so Split throws. A single part such as "5"
                ' fails on splitVals(1), and non-numeric text fails in Convert. All three land in
                ' the Catch and use the default.
                splitVals = temp.Split(delimStr.ToCharArray())
                min = splitVals(0)
                sec = splitVals(1)
                _removeReadErrorFromGridTS = New TimeSpan(0, Convert.ToInt32(min), Convert.ToInt32(sec))
            Catch ex As Exception
                _removeReadErrorFromGridTS = RemoveReadErrorFromGridDefaultTS
            End Try
            _removeReadErrorFromGridTSRead = True
            Return _removeReadErrorFromGridTS
        End Get
        Set(ByVal value As TimeSpan)
            _removeReadErrorFromGridTS = value
            ' Only whole minutes and the Seconds component are saved, so any fraction of a second
            ' is lost. For example, 0:00:30.9 is stored as "0;30" and reads back as 30 seconds.
            programIniFile.setIniParameter("Options", "removeReadErrorFromGridTS", CInt(Math.Truncate([value].TotalMinutes)) & ";" & [value].Seconds)
            _removeReadErrorFromGridTSRead = True
        End Set
    End Property
    ''' <summary>
    ''' The fallback used when the stored value cannot be parsed. As a public shared field it can be
    ''' reassigned, but it only takes effect on a getter's first parse.
    ''' </summary>
    Public Shared RemoveReadErrorFromGridDefaultTS As New TimeSpan(0, 5, 0)


    Private Shared _removeSentFromGridTSRead As Boolean = False
    Private Shared _removeSentFromGridTS As TimeSpan
    ''' <summary>
    ''' Uses the same "minutes;seconds" format and cache-flag scheme as RemoveReadErrorFromGridTS.
    ''' For example, "0;45" reads as 45 seconds, while "abc" or a missing key gives the 30-second
    ''' default.
    ''' </summary>
    Public Shared Property RemoveSentFromGridTS() As TimeSpan
        Get
            If _removeSentFromGridTSRead Then Return _removeSentFromGridTS
            Dim temp As String
            temp = programIniFile.getIniParameter("Options", "removeSentFromGridTS")
            Dim min, sec As String
            Dim splitVals As String() = Nothing
            Dim delimStr = ";"
            Try
                splitVals = temp.Split(delimStr.ToCharArray())
                min = splitVals(0)
                sec = splitVals(1)
                _removeSentFromGridTS = New TimeSpan(0, Convert.ToInt32(min), Convert.ToInt32(sec))
            Catch ex As Exception
                _removeSentFromGridTS = RemoveSentFromGridDefaultTS
            End Try
            _removeSentFromGridTSRead = True
            Return _removeSentFromGridTS
        End Get
        Set(ByVal value As TimeSpan)
            _removeSentFromGridTS = value
            programIniFile.setIniParameter("Options", "removeSentFromGridTS", CInt(Math.Truncate([value].TotalMinutes)) & ";" & [value].Seconds)
            _removeSentFromGridTSRead = True
        End Set
    End Property
    ''' <summary>
    ''' The fallback for RemoveSentFromGridTS when its ini value is missing or malformed.
    ''' </summary>
    Public Shared RemoveSentFromGridDefaultTS As New TimeSpan(0, 0, 30)


    Private Shared _removeDuplicateFromGridTSRead As Boolean = False
    Private Shared _removeDuplicateFromGridTS As TimeSpan
    ''' <summary>
    ''' Same format and caching as the other grid timeouts. For example, "3;abc" fails in
    ''' Convert.ToInt32 and returns the three-minute default.
    ''' </summary>
    Public Shared Property RemoveDuplicateFromGridTS() As TimeSpan
        Get
            If _removeDuplicateFromGridTSRead Then Return _removeDuplicateFromGridTS
            Dim temp As String
            temp = programIniFile.getIniParameter("Options", "removeDuplicateFromGridTS")
            Dim min, sec As String
            Dim splitVals As String() = Nothing
            Dim delimStr = ";"
            Try
                splitVals = temp.Split(delimStr.ToCharArray())
                min = splitVals(0)
                sec = splitVals(1)
                _removeDuplicateFromGridTS = New TimeSpan(0, Convert.ToInt32(min), Convert.ToInt32(sec))
            Catch ex As Exception
                _removeDuplicateFromGridTS = RemoveDuplicateFromGridDefaultTS
            End Try
            _removeDuplicateFromGridTSRead = True
            Return _removeDuplicateFromGridTS
        End Get
        Set(ByVal value As TimeSpan)
            _removeDuplicateFromGridTS = value
            programIniFile.setIniParameter("Options", "removeDuplicateFromGridTS", CInt(Math.Truncate([value].TotalMinutes)) & ";" & [value].Seconds)
            _removeDuplicateFromGridTSRead = True
        End Set
    End Property
    Public Shared RemoveDuplicateFromGridDefaultTS As New TimeSpan(0, 3, 0)

    ''' <summary>
    ''' The ini key "removeReadErrorManually" differs from the property name. Only "true" or "1"
    ''' returns True.
    ''' </summary>
    Private Shared _removeReadErrorFromGridManually As String
    Public Shared Property RemoveReadErrorFromGridManually() As Boolean
        Get
            If _removeReadErrorFromGridManually = "" Then _removeReadErrorFromGridManually = programIniFile.getIniParameter("Options", "removeReadErrorManually")
            If Not _removeReadErrorFromGridManually Is Nothing Then
                If _removeReadErrorFromGridManually.ToLower = "true" Or _removeReadErrorFromGridManually = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _removeReadErrorFromGridManually = value.ToString()
            programIniFile.setIniParameter("Options", "removeReadErrorManually", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Stored under "removeDuplicateManually" and defaults to False for anything other than "true"
    ''' or "1".
    ''' </summary>
    Private Shared _removeDuplicateFromGridManually As String
    Public Shared Property RemoveDuplicateFromGridManually() As Boolean
        Get
            If _removeDuplicateFromGridManually = "" Then _removeDuplicateFromGridManually = programIniFile.getIniParameter("Options", "removeDuplicateManually")
            If Not _removeDuplicateFromGridManually Is Nothing Then
                If _removeDuplicateFromGridManually.ToLower = "true" Or _removeDuplicateFromGridManually = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _removeDuplicateFromGridManually = value.ToString()
            programIniFile.setIniParameter("Options", "removeDuplicateManually", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Stored under "removeSentManually" with the same True-only-on-"true"-or-"1" rule.
    ''' </summary>
    Private Shared _removeSentFromGridManually As String
    Public Shared Property RemoveSentFromGridManually() As Boolean
        Get
            If _removeSentFromGridManually = "" Then _removeSentFromGridManually = programIniFile.getIniParameter("Options", "removeSentManually")
            If Not _removeSentFromGridManually Is Nothing Then
                If _removeSentFromGridManually.ToLower = "true" Or _removeSentFromGridManually = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _removeSentFromGridManually = value.ToString()
            programIniFile.setIniParameter("Options", "removeSentManually", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Kept in memory only, with no ini or registry backing, so it starts False on every run.
    ''' </summary>
    Private Shared _ignoreUpdateChecks As Boolean
    Public Shared Property IgnoreUpdateChecks() As Boolean
        Get
            Return _ignoreUpdateChecks
        End Get
        Set(ByVal value As Boolean)
            _ignoreUpdateChecks = value
        End Set
    End Property

    ''' <summary>
    ''' Walks down the chain of nested WebExceptions and keeps the innermost status. The walk stops
    ''' at the first inner exception that is not a WebException. The message is chosen from that
    ''' innermost status, while the Else text and the log line report the outer exception's own
    ''' status. For example, an outer failure wrapping a ConnectFailure shows the "not connected"
    ''' text.
    ''' </summary>
    Public Shared Sub displayWebError(ByVal we As Net.WebException, ByVal heading As String)
        Dim message As String
        Dim status As Net.WebExceptionStatus = we.Status
        Dim innerException As Net.WebException = TryCast(we.InnerException, Net.WebException)
        While Not innerException Is Nothing
            status = innerException.Status
            innerException = TryCast(innerException.InnerException, Net.WebException)
        End While

        ' message starts as Nothing, and VB string concatenation treats Nothing as empty, so the
        ' first += simply yields the chosen text.
        Select Case status
            ' A cancelled request is grouped with a failed connect and shows the same "not
            ' connected" text.
            Case Net.WebExceptionStatus.ConnectFailure, Net.WebExceptionStatus.RequestCanceled
                message += "It appears you are not connected to the Internet. Please make sure you are connected to the Internet before continuing to use Touch Type."
                message += vbCrLf & vbCrLf
            Case Net.WebExceptionStatus.ReceiveFailure, Net.WebExceptionStatus.SendFailure, Net.WebExceptionStatus.ConnectionClosed
                message += "It appears your Internet connection was not available while performing the transaction.  Please try again. " & vbCrLf & vbCrLf & "If this problem persits, make sure you are still connected to the Internet before you continue."
                message += vbCrLf & vbCrLf
            Case Net.WebExceptionStatus.NameResolutionFailure
                message += "We were unable to resolve the server address. This error might be caused by one of the following:" & vbCrLf & _
                            "1. You are not connected to the Internet.  Make sure your Internet connection is active." & vbCrLf & _
                            "2. Your DNS settings are not configured correctly or the DNS server you are using is unavailable.  Contact your Network Administrator or your Internet Service Provider (ISP) about this problem."
                message += vbCrLf & vbCrLf
            Case Else
                message += "Unable to establish a connection with the server. Please make sure you are still connected to the Internet before you continue. " & we.Status.ToString
                message += vbCrLf & vbCrLf
        End Select

        ' Logged before the box is shown, because the message box blocks until dismissed. The
        ' status appears both by name and, through implicit conversion, as its number in
        ' parentheses.
        SharedCode2.Log.logEvent("WEB EXCEPTION ERROR :: " & we.Message & vbCrLf & "Status: " & we.Status.ToString & "(" & we.Status & ")" & vbCrLf & we.StackTrace)

        displayErrorInMsgBox(message, MessageBoxIcon.Exclamation, heading)

    End Sub

    ''' <summary>
    ''' Nothing is normalised to "". When both message and heading are empty, a generic text is
    ''' shown. A non-empty heading is placed on its own line above the message, and the caption is
    ''' always "Error", even for the Information icon used for warnings. DefaultDesktopOnly shows
    ''' the box without an owner form.
    ''' </summary>
    Public Shared Sub displayErrorInMsgBox(ByVal message As String, ByVal icon As MessageBoxIcon, ByVal heading As String)
        If (message Is Nothing) Then message = ""
        If (heading Is Nothing) Then heading = ""
        If (message = "" And heading = "") Then
            message = "Unexpected Error. Additional informatiom is not available."
        End If
        If heading = "" Then
            MessageBox.Show(message, "Error", MessageBoxButtons.OK, icon, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Else
            MessageBox.Show(heading & vbCrLf & message, "Error", MessageBoxButtons.OK, icon, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End If
    End Sub

    ''' <summary>
    ''' Convenience overload that uses the Exclamation style and allows the feedback dialog.
    ''' </summary>
    Public Shared Sub displayError(ByVal message As String, ByVal exc As Exception, ByVal heading As String)
        displayError(message, exc, MsgBoxStyle.Exclamation, heading, True)
    End Sub

    ''' <summary>
    ''' Logs first, then routes on exact types, so subclasses do not match, and only the direct
    ''' inner exception is checked. Web errors go to displayWebError with an empty heading, and the
    ''' caller's message is not shown. IdDoesNotExistException gives a plain box, and GeneralWarning
    ''' gives a "Warning: " information box. Everything else opens FormError with the logged details
    ''' when feedback is allowed. Otherwise, or if FormError itself throws, a plain box with a "Post
    ''' Error: " heading is shown.
    ''' </summary>
    Public Shared Sub displayError(ByVal message As String, ByVal exc As Exception, ByVal messageBoxEnum As MsgBoxStyle, ByVal heading As String, Optional ByVal allowFeedback As Boolean = True)
        ' Nothing compares equal to "" here, so a Nothing heading also receives the default. Its
        ' trailing ": " joins directly to the message in the no-exception log line, as in "ERROR::
        ' An unexpected error has occurred: <message>".
        If heading = "" Then
            heading = "An unexpected error has occurred: "
        End If

        Dim errText As String

        If exc Is Nothing Then
            errText = "ERROR:: " & heading & message
        Else
            errText = "ERROR:: " & vbCrLf & heading & vbCrLf & message & vbCrLf
            errText += "::Message:: " & vbCrLf & exc.Message & vbCrLf
            errText += "::Type:: " & vbCrLf & exc.GetType.ToString & vbCrLf
            errText += "::Source:: " & vbCrLf & exc.Source.ToString & vbCrLf
            errText += "::Stack:: " & vbCrLf & exc.StackTrace & vbCrLf
            If Not exc.InnerException Is Nothing Then
                errText += "::Inner Ex:: " & vbCrLf & exc.InnerException.ToString & vbCrLf
            End If
        End If
        SharedCode2.Log.logEvent(errText)

        If Not exc Is Nothing Then
            If exc.GetType Is GetType(Net.WebException) OrElse (exc.InnerException IsNot Nothing AndAlso exc.InnerException.GetType Is GetType(Net.WebException)) Then
                TheClient.displayWebError(CType(If(exc.GetType Is GetType(Net.WebException), exc, exc.InnerException), Net.WebException), "")
            ElseIf exc.GetType Is GetType(IxneLia.SharedCodeCS.Util.IdDoesNotExistException) OrElse (exc.InnerException IsNot Nothing AndAlso exc.InnerException.GetType Is GetType(IxneLia.SharedCodeCS.Util.IdDoesNotExistException)) Then
                displayErrorInMsgBox(message, MessageBoxIcon.Exclamation, heading)
            ElseIf exc.GetType Is GetType(IxneLia.SharedCodeCS.Util.GeneralWarning) OrElse (exc.InnerException IsNot Nothing AndAlso exc.InnerException.GetType Is GetType(IxneLia.SharedCodeCS.Util.GeneralWarning)) Then
                displayErrorInMsgBox("Warning: " & message, MessageBoxIcon.Information, "")
            Else
                If allowFeedback = True Then
                    Try
                        ' FormError is shown modally and disposed only after ShowDialog returns.
                        ' An exception anywhere in this block falls back to the plain message box.
                        Dim frmErr As New FormError
                        frmErr.ErrorHeading = heading
                        frmErr.ErrorMessage = message
                        frmErr.ErrorDetails = errText
                        frmErr.ShowDetailsBttn = True
                        frmErr.ShowDialog()
                        frmErr.Dispose()
                    Catch ex As Exception
                        displayErrorInMsgBox(message, MessageBoxIcon.Exclamation, "Post Error: " & heading)
                    End Try
                Else
                    displayErrorInMsgBox(message, MessageBoxIcon.Exclamation, "Post Error: " & heading)
                End If

            End If
        Else
            displayErrorInMsgBox(message, MessageBoxIcon.Exclamation, heading)
        End If

    End Sub

    ''' <summary>
    ''' Carries the notification text in, and carries the user's choice back out through
    ''' showFutureNotifications. That field starts True and is cleared only when the user ticks the
    ''' ignore option, so callers read it after DisplayNotification returns.
    ''' </summary>
    Public Class DisplayNotificationArgs
        Public message As String
        Public title As String
        Public icon As FormCustomQuestionMsgBox.IconType
        Public showFutureNotifications As Boolean
        Public Sub New(ByVal title As String, ByVal message As String, ByVal icon As FormCustomQuestionMsgBox.IconType)
            Me.message = message
            Me.title = title
            Me.icon = icon
            showFutureNotifications = True
        End Sub
    End Class

    ''' <summary>
    ''' Shows a topmost, OK-only modal dialog whose body is the title, a blank line, then the
    ''' message. When AutoCloseNotifyMsg is on, the dialog auto-closes starting from
    ''' NotifyMsgTimeOut. The call blocks until the dialog closes. The result is read before
    ''' Dispose, and OkAndFutureIgnore is the only result that changes args.
    ''' </summary>
    Public Shared Sub DisplayNotification(ByVal sender As Object, ByVal args As DisplayNotificationArgs)
        Dim msg As New FormCustomQuestionMsgBox
        msg.DialogType = FormCustomQuestionMsgBox.DiagType.OkOnly
        msg.MessageIcon = args.icon
        msg.Text = args.title
        msg.TopMost = True
        msg.QuestionText = args.title & vbCrLf & vbCrLf & args.message
        If TheClient.AutoCloseNotifyMsg Then
            msg.EnableAutoClose = True
            msg.AutoCloseStartAt = TheClient.NotifyMsgTimeOut
        End If
        msg.ShowFutureIgnorePanel = True
        msg.FutureIgnoreText = "Don't display this type of message again."
        msg.RelativeLocation = FormCustomQuestionMsgBox.RelativeLocationType.CenterToScreen
        msg.ClientSize = New Size(370, 150)
        msg.ShowDialog()
        Select Case msg.DialogResult
            Case FormCustomQuestionMsgBox.Result.OkAndFutureIgnore
                args.showFutureNotifications = False
        End Select
        msg.Dispose()

    End Sub


    Public Shared Sub SentAlertEmail(ByVal subject As String, ByVal message As String)
    End Sub

    ''' <summary>
    ''' Writes at the VERBOSE level, whereas logEssential uses ESSENTIAL. Which levels reach the log
    ''' file is decided by the shared logger.
    ''' </summary>
    Public Shared Sub logVerbose(ByVal msg As String)
        SharedCode2.Log.logEvent(msg, SharedCode2.LogFile.LogLevel.VERBOSE)
    End Sub

    Public Shared Sub logEssential(ByVal msg As String)
        SharedCode2.Log.logEvent(msg, SharedCode2.LogFile.LogLevel.ESSENTIAL)
    End Sub

    ''' <summary>
    ''' Fetches the page at TransClusterURL, which re-reads the ini and logs the address on each
    ''' call, using a 5000 timeout argument. A Nothing result is returned as "", so callers never
    ''' receive Nothing.
    ''' </summary>
    Public Shared Function getServerMessage() As String
        Debug.WriteLine("in transclient.getServerMessage()")
        Dim result As String = SharedCode2.WebUtil.GetHTTPPage(TransClusterURL, 5000)
        If result Is Nothing Then result = ""
        Return result
    End Function


    ''' <summary>
    ''' A one-shot flag. Whoever reads ReloadHandlers first after it is set consumes it.
    ''' </summary>
    Private Shared _reloadHandlers As Boolean = False

    ''' <summary>
    ''' Read-and-clear: the Return value is taken before the Finally block resets the field. For
    ''' example, after setting True, the first read returns True and the second returns False.
    ''' </summary>
    Public Shared Property ReloadHandlers() As Boolean
        Get
            Try
                Return _reloadHandlers
            Finally
                _reloadHandlers = False
            End Try
        End Get

        Set(ByVal value As Boolean)
            _reloadHandlers = value
        End Set
    End Property


End Class

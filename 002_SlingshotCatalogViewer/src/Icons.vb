' Provides the application's icons as shared, lazily loaded properties. Each getter loads its icon
' on first use and caches it in a private shared field. A setter replaces the cached icon, and
' setting Nothing makes the next read load it again. Icons come from three sources: resources
' embedded in this assembly through GetEmbeddedIcon, shell icons by index through Util.ShellIcon,
' and icons extracted from system files through Util.ExtractIcon. Only MsgboxNetDisconnect picks
' its source by Windows version.
Imports SharedCodeCS2
Imports IxneLia.SharedCode2
Imports System.Drawing
Imports System.IO
Imports System.Reflection

Public Class Icons
    ''' <summary>
    ''' Prefix of every embedded resource name. Manifest resource names are the project's root
    ''' namespace plus the file name, e.g. "SlingshotCatalogViewer.Icon_app.ico", so this must match
    ''' the root namespace or every embedded lookup fails.
    ''' </summary>
    Shared _appNameSpace As String = "SlingshotCatalogViewer"

    Private Shared _appIcon As Icon
    ''' <summary>
    ''' Every caller gets the same cached Icon object, so a caller that disposes it leaves the cache
    ''' holding a disposed icon until a setter replaces it.
    ''' </summary>
    Public Shared Property ApplicationIcon() As Icon
        Get
            ' This null check is the whole caching rule: the first read loads, and later reads
            ' return the same object.
            If _appIcon Is Nothing Then
                _appIcon = GetEmbeddedIcon(_appNameSpace & ".Icon_app.ico")
            End If
            Return _appIcon
        End Get
        Set(ByVal value As Icon)
            ' Setting an icon overrides the built-in source for every later read; setting Nothing
            ' restores loading on the next get.
            _appIcon = value
        End Set
    End Property

    Private Shared _notifyIcon As Icon
    Public Shared Property NotifyIcon() As Icon
        Get
            If _notifyIcon Is Nothing Then
                ' Loaded from its own embedded file, separate from ApplicationIcon, and cached
                ' separately.
                _notifyIcon = GetEmbeddedIcon(_appNameSpace & ".Icon_app16.ico")
            End If
            Return _notifyIcon
        End Get
        Set(ByVal value As Icon)
            _notifyIcon = value
        End Set
    End Property

    Private Shared _about As Icon
    Public Shared Property About() As Icon
        Get
            If _about Is Nothing Then
                _about = GetEmbeddedIcon(_appNameSpace & ".Icon_about24.ico")
            End If
            Return _about
        End Get
        Set(ByVal value As Icon)
            _about = value
        End Set
    End Property

    Private Shared _openFolder As Icon
    Public Shared Property OpenFolder() As Icon
        Get
            If _openFolder Is Nothing Then
                ' Taken from the shell by index through Util.ShellIcon instead of from this
                ' assembly's resources.
                _openFolder = Util.ShellIcon(4, False)
            End If
            Return _openFolder
        End Get
        Set(ByVal value As Icon)
            _openFolder = value
        End Set
    End Property

    Private Shared _online As Icon
    Public Shared Property Online() As Icon
        Get
            If _online Is Nothing Then
                _online = GetEmbeddedIcon(_appNameSpace & ".Icon_connect16.ico")
            End If
            Return _online
        End Get
        Set(ByVal value As Icon)
            _online = value
        End Set
    End Property

    Private Shared _offline As Icon
    Public Shared Property Offline() As Icon
        Get
            If _offline Is Nothing Then
                _offline = GetEmbeddedIcon(_appNameSpace & ".Icon_disconnect16.ico")
            End If
            Return _offline
        End Get
        Set(ByVal value As Icon)
            _offline = value
        End Set
    End Property

    Private Shared _messageWaiting As Icon
    Public Shared Property MessageWaiting() As Icon
        Get
            If _messageWaiting Is Nothing Then
                ' Shell icon by index, like OpenFolder; no embedded resource backs it.
                _messageWaiting = Util.ShellIcon(172, False)
            End If
            Return _messageWaiting
        End Get
        Set(ByVal value As Icon)
            _messageWaiting = value
        End Set
    End Property

    Private Shared _handlers As Icon
    Public Shared Property Handlers() As Icon
        Get
            If _handlers Is Nothing Then
                _handlers = GetEmbeddedIcon(_appNameSpace & ".Icon_handlers16.ico")
            End If
            Return _handlers
        End Get
        Set(ByVal value As Icon)
            _handlers = value
        End Set
    End Property

    Private Shared _handler As Icon
    Public Shared Property Handler() As Icon
        Get
            If _handler Is Nothing Then
                _handler = GetEmbeddedIcon(_appNameSpace & ".Icon_process16.ico")
            End If
            Return _handler
        End Get
        Set(ByVal value As Icon)
            _handler = value
        End Set
    End Property

    Private Shared _calendar As Icon
    Public Shared Property Calendar() As Icon
        Get
            If _calendar Is Nothing Then
                _calendar = GetEmbeddedIcon(_appNameSpace & ".Icon_calendar16.ico")
            End If
            Return _calendar
        End Get
        Set(ByVal value As Icon)
            _calendar = value
        End Set
    End Property

    Private Shared _users As Icon
    Public Shared Property Users() As Icon
        Get
            If _users Is Nothing Then
                _users = GetEmbeddedIcon(_appNameSpace & ".Icon_users16.ico")
            End If
            Return _users
        End Get
        Set(ByVal value As Icon)
            _users = value
        End Set
    End Property

    Private Shared _user As Icon
    Public Shared Property User() As Icon
        Get
            If _user Is Nothing Then
                _user = GetEmbeddedIcon(_appNameSpace & ".Icon_user16.ico")
            End If
            Return _user
        End Get
        Set(ByVal value As Icon)
            _user = value
        End Set
    End Property


    Private Shared _notifyUpload As Icon
    Public Shared Property NotifyUpload() As Icon
        Get
            If _notifyUpload Is Nothing Then
                _notifyUpload = GetEmbeddedIcon(_appNameSpace & ".Icon_upload16.ico")
            End If
            Return _notifyUpload
        End Get
        Set(ByVal value As Icon)
            _notifyUpload = value
        End Set
    End Property

    Private Shared _notifyError As Icon
    Public Shared Property NotifyError() As Icon
        Get
            If _notifyError Is Nothing Then
                _notifyError = GetEmbeddedIcon(_appNameSpace & ".Icon_error16.ico")
            End If
            Return _notifyError
        End Get
        Set(ByVal value As Icon)
            _notifyError = value
        End Set
    End Property

    Private Shared _msgboxInfo As Icon
    Public Shared Property MsgboxInfo() As Icon
        Get
            If _msgboxInfo Is Nothing Then
                ' Extracted from explorer.exe by index. MsgboxQuestion asks for the same file and
                ' index, so both hold the same image, each in its own cached instance.
                _msgboxInfo = Util.ExtractIcon("explorer.exe", &H7, True)
            End If
            Return _msgboxInfo
        End Get
        Set(ByVal value As Icon)
            _msgboxInfo = value
        End Set
    End Property

    Private Shared _msgboxCritical As Icon
    Public Shared Property MsgboxCritical() As Icon
        Get
            If _msgboxCritical Is Nothing Then
                ' Same extraction as MsgboxInfo, with a different index into explorer.exe.
                _msgboxCritical = Util.ExtractIcon("explorer.exe", &H9, True)
            End If
            Return _msgboxCritical
        End Get
        Set(ByVal value As Icon)
            _msgboxCritical = value
        End Set
    End Property

    Private Shared _msgboxExclamation As Icon
    Public Shared Property MsgboxExclamation() As Icon
        Get
            If _msgboxExclamation Is Nothing Then
                ' A third explorer.exe index, distinct from those of MsgboxInfo and
                ' MsgboxCritical.
                _msgboxExclamation = Util.ExtractIcon("explorer.exe", &H8, True)
            End If
            Return _msgboxExclamation
        End Get
        Set(ByVal value As Icon)
            _msgboxExclamation = value
        End Set
    End Property

    Private Shared _msgboxQuestion As Icon
    Public Shared Property MsgboxQuestion() As Icon
        Get
            If _msgboxQuestion Is Nothing Then
                _msgboxQuestion = Util.ExtractIcon("explorer.exe", &H7, True)
            End If
            Return _msgboxQuestion
        End Get
        Set(ByVal value As Icon)
            _msgboxQuestion = value
        End Set
    End Property

    Private Shared _msgboxAutoUpdate As Icon
    Public Shared Property MsgboxAutoUpdate() As Icon
        Get
            If _msgboxAutoUpdate Is Nothing Then
                ' Extracted by index from shell32.dll rather than explorer.exe.
                _msgboxAutoUpdate = Util.ExtractIcon("shell32.dll", &HD, True)
            End If
            Return _msgboxAutoUpdate
        End Get
        Set(ByVal value As Icon)
            _msgboxAutoUpdate = value
        End Set
    End Property

    Private Shared _msgboxNetDisconnect As Icon
    Public Shared Property MsgboxNetDisconnect() As Icon
        Get
            If _msgboxNetDisconnect Is Nothing Then
                ' Only an exact "Windows XP" result from OS_Version selects the embedded icon; any
                ' other string extracts index 23 from netshell.dll.
                Select Case WindowsUtil.OS_Version()
                    Case "Windows XP"
                        _msgboxNetDisconnect = GetEmbeddedIcon(_appNameSpace & ".Icon_msgbox_NetDisconnect.ico")
                    Case Else
                        _msgboxNetDisconnect = Util.ExtractIcon("netshell.dll", 23, True)
                End Select
            End If
            Return _msgboxNetDisconnect
        End Get
        Set(ByVal value As Icon)
            _msgboxNetDisconnect = value
        End Set
    End Property


    Private Shared _closePanel As Icon
    Public Shared Property ClosePanel() As Icon
        Get
            If _closePanel Is Nothing Then
                ' ClosePanel, CopyConsole and SaveConsole follow the same embedded pattern, so
                ' their files must exist under the same namespace prefix.
                _closePanel = GetEmbeddedIcon(_appNameSpace & ".Icon_close_black16.ico")
            End If
            Return _closePanel
        End Get
        Set(ByVal value As Icon)
            _closePanel = value
        End Set
    End Property

    Private Shared _copyConsole As Icon
    Public Shared Property CopyConsole() As Icon
        Get
            If _copyConsole Is Nothing Then
                _copyConsole = GetEmbeddedIcon(_appNameSpace & ".Icon_copy_black16.ico")
            End If
            Return _copyConsole
        End Get
        Set(ByVal value As Icon)
            _copyConsole = value
        End Set
    End Property

    Private Shared _saveConsole As Icon
    Public Shared Property SaveConsole() As Icon
        Get
            If _saveConsole Is Nothing Then
                _saveConsole = GetEmbeddedIcon(_appNameSpace & ".Icon_save_black16.ico")
            End If
            Return _saveConsole
        End Get
        Set(ByVal value As Icon)
            _saveConsole = value
        End Set
    End Property

    ''' <summary>
    ''' Looks the name up among this assembly's manifest resources. GetManifestResourceStream
    ''' returns Nothing for an unknown name, so a misspelled name surfaces as an exception from the
    ''' Icon constructor rather than as a missing icon.
    ''' </summary>
    Shared Function GetEmbeddedIcon(ByVal strName As String) As System.Drawing.Icon
        Dim stream As Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(strName)

        ' The Icon is built from the stream and returned uncached; only the properties keep icons
        ' for reuse.
        Dim i As New System.Drawing.Icon(stream)
        Return i
    End Function

    ''' <summary>
    ''' Returns every manifest resource name in the assembly, which shows the exact strings
    ''' GetEmbeddedIcon expects.
    ''' </summary>
    Shared Function GetListOfEmbeddedResources() As String()
        Return System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames
    End Function


End Class

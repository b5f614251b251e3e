' Lazily loads and caches a set of shared Icon objects, each taken by resource index from
' shell32.dll or explorer.exe through the shell ExtractIconEx call. A property getter extracts its
' icon on first access and returns the same cached object afterwards. Its setter replaces the
' cache, and setting Nothing makes the next get extract again. shellicon is a shortcut to
' extracticon for shell32.dll, and extracticon keeps only the requested size and releases the
' other handle.
Option Strict On
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Microsoft.Win32

Public Class iconutil

    '-------------------------------------------------------------------------
    'icon variables 
    '-------------------------------------------------------------------------
    Private Shared _openfolder As Icon
    ''' <summary>
    ''' These backing fields are shared across the process, and Nothing means the icon has not been
    ''' loaded yet.
    ''' </summary>
    Private Shared _messagewaiting As Icon
    Private Shared _msgboxinfo As Icon
    Private Shared _msgboxcritical As Icon
    Private Shared _msgboxexclamation As Icon
    Private Shared _msgboxquestion As Icon
    Private Shared _msgboxautoupdate As Icon


    '-------------------------------------------------------------------------
    'icon properties
    '-------------------------------------------------------------------------
    Public Shared Property openfolder() As Icon
        Get
            If _openfolder Is Nothing Then
                ' shellicon is called without its large argument, so this icon and messagewaiting
                ' come back at the small size.
                _openfolder = shellicon(4)
            End If
            Return _openfolder
        End Get
        Set(ByVal value As Icon)
            _openfolder = value
        End Set
    End Property
    Public Shared Property messagewaiting() As Icon
        Get
            If _messagewaiting Is Nothing Then
                _messagewaiting = shellicon(172)
            End If
            Return _messagewaiting
        End Get
        Set(ByVal value As Icon)
            _messagewaiting = value
        End Set
    End Property
    Public Shared Property msgboxinfo() As Icon
        Get
            If _msgboxinfo Is Nothing Then
                ' The explorer.exe icons and the shell32.dll one below are requested at the large
                ' size.
                _msgboxinfo = extracticon("explorer.exe", 7, True)
            End If
            Return _msgboxinfo
        End Get
        Set(ByVal value As Icon)
            _msgboxinfo = value
        End Set
    End Property
    Public Shared Property msgboxcritical() As Icon
        Get
            If _msgboxcritical Is Nothing Then
                _msgboxcritical = extracticon("explorer.exe", 9, True)
            End If
            Return _msgboxcritical
        End Get
        Set(ByVal value As Icon)
            _msgboxcritical = value
        End Set
    End Property
    Public Shared Property msgboxexclamation() As Icon
        Get
            If _msgboxexclamation Is Nothing Then
                _msgboxexclamation = extracticon("explorer.exe", 8, True)
            End If
            Return _msgboxexclamation
        End Get
        Set(ByVal value As Icon)
            _msgboxexclamation = value
        End Set
    End Property
    Public Shared Property msgboxquestion() As Icon
        Get
            If _msgboxquestion Is Nothing Then
                _msgboxquestion = extracticon("explorer.exe", 7, True)
            End If
            Return _msgboxquestion
        End Get
        Set(ByVal value As Icon)
            _msgboxquestion = value
        End Set
    End Property
    Public Shared Property msgboxautoupdate() As Icon
        Get
            If _msgboxautoupdate Is Nothing Then
                _msgboxautoupdate = extracticon("shell32.dll", 13, True)
            End If
            Return _msgboxautoupdate
        End Get
        Set(ByVal value As Icon)
            _msgboxautoupdate = value
        End Set
    End Property

    '-------------------------------------------------------------------------
    'icon functions
    '-------------------------------------------------------------------------
    Public Shared Function shellicon(ByVal index As Integer, Optional ByVal large As Boolean = False) As Icon
        Return extracticon("shell32.dll", index, large)
    End Function

    Public Shared Function extracticon(ByVal executable As String, ByVal index As Integer, Optional ByVal large As Boolean = False) As Icon
        ' ExtractIconEx writes handles into arrays, so each size gets a one-element array to
        ' receive the single icon asked for with nIcons set to 1.
        Dim phicon_large As IntPtr() = New IntPtr() {New IntPtr}
        Dim phicon_small As IntPtr() = New IntPtr() {New IntPtr}

        Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\explorer\shellicons()")

        ' Passing both arrays makes one call return both the large and the small handle for the
        ' same index.
        ExtractIconEx(executable, index, phicon_large, phicon_small, 1)

        Dim icon As Icon
        If large = True Then
            ' Icon.FromHandle wraps the chosen handle. The other size is destroyed right away, and
            ' only if a handle came back, so IntPtr.Zero is never passed to DestroyIcon.
            icon = Icon.FromHandle(phicon_large(0))
            If phicon_small(0) <> IntPtr.Zero Then DestroyIcon(phicon_small(0))
        Else
            icon = Icon.FromHandle(phicon_small(0))
            If phicon_large(0) <> IntPtr.Zero Then DestroyIcon(phicon_large(0))
        End If

        ' The array entries are cleared after use, and the returned Icon still holds the chosen
        ' handle.
        phicon_large(0) = IntPtr.Zero
        phicon_small(0) = IntPtr.Zero

        Return icon

    End Function

    '-------------------------------------------------------------------------
    'icon extract (dll)
    '-------------------------------------------------------------------------

    Private Declare Auto Function ExtractIconEx Lib "shell32.dll" (ByVal lpszFile As String, ByVal niIconIndex As Integer, ByVal phIconLarge As IntPtr(), ByVal phIconSmall As IntPtr(), ByVal nIcons As Integer) As Integer

    ''' <summary>
    ''' Releases an icon handle from ExtractIconEx. extracticon uses it for the size it does not
    ''' return.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

End Class

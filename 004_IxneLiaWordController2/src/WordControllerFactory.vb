' Starts Word once through COM automation to learn its version number and default document folder,
' and caches both in shared fields. It then uses the version to pick a version-specific controller
' or to decide whether Word counts as usable. Both public properties load lazily through the same
' private routine, which fills both fields in one pass, so whichever property is read first pays
' the cost of launching and quitting Word. Per-release configuration switches gate only Word 2007
' and later.
Imports IxneLia.SharedCode2
Imports IxneLia.SharedCode2.RegistryUtil

Public Class WordControllerFactory
    ''' <summary>
    ''' The value -1 means the version has not been read yet; officeVersionNumber checks for it
    ''' before loading.
    ''' </summary>
    Private Shared _officeVersionNumber As Integer = -1
    ''' <summary>
    ''' Nothing means the folder has not been read yet; wordStartUpFolder checks for it before
    ''' loading.
    ''' </summary>
    Private Shared _wordStartUpFolder As String = Nothing
    ''' <summary>
    ''' Each Allow setting is read from the Word section of the configuration and defaults to True
    ''' when absent, so a release is blocked only when the setting is explicitly False. Only
    ''' wordInstalled consults these settings.
    ''' </summary>
    Public Shared Function AllowWord2007() As Boolean
        Return Config.getBooleanSetting("Word", "AllowWord2007", True)
    End Function
    Public Shared Function AllowWord2010() As Boolean
        Return Config.getBooleanSetting("Word", "AllowWord2010", True)
    End Function
    Public Shared Function AllowWord2013() As Boolean
        Return Config.getBooleanSetting("Word", "AllowWord2013", True)
    End Function
    Public Shared Function AllowWord2016() As Boolean
        Return Config.getBooleanSetting("Word", "AllowWord2016", True)
    End Function
    ''' <summary>
    ''' Launches a Word instance, reads its version and default folder into both shared fields, then
    ''' quits it. If CreateObject itself fails, the exception reaches the caller, because that call
    ''' sits before the Try.
    ''' </summary>
    Private Shared Sub setWordControllerFactoryProperties()
        Dim wordApp = CreateObject("Word.Application")
        Dim sOfficeVersion As String = ""
        Dim seperatorAsString As String = ""
        Try
            Try
                sOfficeVersion = wordApp.Version
                ' Word reports its version with a dot, such as "16.0". Swapping in the user's
                ' decimal separator from the registry lets the culture-aware string-to-Integer
                ' conversion parse it: with "," the text becomes "16,0" and converts to 16.
                seperatorAsString = GetValue("Control Panel\International\", "sDecimal", Nothing, AccessType.CurrentUser)
                If Not seperatorAsString Is Nothing AndAlso Not seperatorAsString.Equals("") Then
                    sOfficeVersion = sOfficeVersion.Replace(".", seperatorAsString)
                End If
                _officeVersionNumber = CType(sOfficeVersion, Integer)
            Catch ex As Exception
                Log.logEvent("Unable to read decimal separator from Registry. " + ex.ToString())
                ' Used when the registry read or the conversion throws: assigns Word's version
                ' directly to the Integer field.
                _officeVersionNumber = wordApp.Version
            Finally
                ' Logging in Finally records the detected values whether or not the primary
                ' conversion succeeded.
                Log.logEvent("Detected MS Word version: " & wordApp.Version & ", separator=" & seperatorAsString & ", sOfficeVersion=" & sOfficeVersion & ", _officeVersionNumber=" & _officeVersionNumber)
            End Try

            Dim wdFormatDocument As String = 8
            ' Reads Word's default document folder while the helper instance is still running.
            _wordStartUpFolder = wordApp.Options.DefaultFilePath(wdFormatDocument)
        Finally
            If wordApp IsNot Nothing Then
                ' Quits without saving, so the helper instance is closed even when reading the
                ' version or the folder threw.
                wordApp.Quit(False)
            End If
            wordApp = Nothing
        End Try
    End Sub
    Public Shared ReadOnly Property wordStartUpFolder() As String
        Get
            If _wordStartUpFolder Is Nothing Then
                setWordControllerFactoryProperties()
            End If
            Return _wordStartUpFolder
        End Get
    End Property
    Public Shared ReadOnly Property officeVersionNumber() As Integer
        Get
            If _officeVersionNumber = -1 Then
                setWordControllerFactoryProperties()
            End If
            Return _officeVersionNumber
        End Get
    End Property
    Public Shared ReadOnly Property officeVersion() As Enumerations.OfficeVersion
        Get
            ' Maps Word's major version number to the enumeration; any number not listed, such as
            ' 13, yields Unknown.
            Select Case officeVersionNumber
                Case 16
                    Return Enumerations.OfficeVersion.Office2016
                Case 15
                    Return Enumerations.OfficeVersion.Office2013
                Case 14
                    Return Enumerations.OfficeVersion.Office2010
                Case 12
                    Return Enumerations.OfficeVersion.Office2007
                Case 11
                    Return Enumerations.OfficeVersion.Office2003
                Case 10
                    Return Enumerations.OfficeVersion.OfficeXP
                Case 9
                    Return Enumerations.OfficeVersion.Office2000
                Case Else
                    Return Enumerations.OfficeVersion.Unknown
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns a new controller on each call. Office 2000 and XP share WordControllerXP, and
    ''' Unknown throws. The Allow settings are not checked here; they apply only in wordInstalled.
    ''' </summary>
    Public Shared Function getWordController() As WordController2
        Dim oWordController As WordController2

        Select Case officeVersion
            Case Enumerations.OfficeVersion.Office2003
                oWordController = New WordController2003()
            Case Enumerations.OfficeVersion.Office2000, Enumerations.OfficeVersion.OfficeXP
                oWordController = New WordControllerXP()
            Case Enumerations.OfficeVersion.Office2007
                oWordController = New WordController2007()
            Case Enumerations.OfficeVersion.Office2010
                oWordController = New WordController2010()
            Case Enumerations.OfficeVersion.Office2013
                oWordController = New WordController2013()
            Case Enumerations.OfficeVersion.Office2016
                oWordController = New WordController2016()
            Case Else
                Throw New Exception("Invalid Word Version detected.")
        End Select

        Return oWordController
    End Function
    ''' <summary>
    ''' Returns True for Office 2000, XP and 2003 unconditionally, and for 2007 through 2016 only
    ''' when the matching Allow setting is True. It returns False for Unknown.
    ''' </summary>
    Public Shared Function wordInstalled() As Boolean
        Dim blnInstalled As Boolean = False
        Try
            Select Case officeVersion
                Case Enumerations.OfficeVersion.Office2000, Enumerations.OfficeVersion.OfficeXP, Enumerations.OfficeVersion.Office2003
                    blnInstalled = True
                Case Enumerations.OfficeVersion.Office2007
                    If AllowWord2007() Then
                        blnInstalled = True
                    End If
                Case Enumerations.OfficeVersion.Office2010
                    If AllowWord2010() Then
                        blnInstalled = True
                    End If
                Case Enumerations.OfficeVersion.Office2013
                    If AllowWord2013() Then
                        blnInstalled = True
                    End If
                Case Enumerations.OfficeVersion.Office2016
                    If AllowWord2016() Then
                        blnInstalled = True
                    End If
            End Select
        Catch ex As Exception
            ' Any failure is reported as not installed rather than raised, including Word not
            ' being creatable through COM or the version lookup throwing.
            blnInstalled = False
        End Try

        Return blnInstalled
    End Function

End Class

' The constructor runs ReloadParameters and switches off root files before it sets the extension
' list. Start reads CreateRegistryKeys before delegating to the base Start. That setting loads on
' first read from the "CreateRegKeys" value of the Olympus4000 section, with Yes as the default.
' ProcessFile returns a new SuperVoice for any path.
Imports IxneLia.SharedCode2.Config
Imports SharedCodeCS2

''' <summary>
''' Handler for the Olympus4000 type. Its file filter holds only ".sollatra".
''' </summary>
Public Class HandlerDS4000
    Inherits VoiceHandler
    ''' <summary>
    ''' Cached setting; the getter treats the enum's default (zero) value as not yet loaded and
    ''' reads the settings store again.
    ''' </summary>
    Private _createRegistryKeys As YesNoOption


    Sub New()
        MyBase.New(Enumerations2.HandlerType.Olympus4000)

        ReloadParameters()

        IncludeRootFiles = False

        ' Set after ReloadParameters, so this list is what the handler holds when construction
        ' ends.
        _fileExtFilter = New ArrayList()
        _fileExtFilter.Add(".sollatra")
    End Sub

    Public Overrides Sub ReloadParameters()
        MyBase.ReloadParameters()

    End Sub

    Public Overrides Function GetWorktype(ByVal folder As String) As String
    End Function

    Public Overrides Function ProcessFile(filepath As String) As SuperVoice
        Dim sv As New SuperVoice
        Return sv
    End Function

    Public Overrides Sub SetWorktype(ByVal folder As String, ByVal value As String)
    End Sub

    Public Overloads Overrides Sub Start()
        If CreateRegistryKeys Then
            Try
            Catch Ex As Exception
            End Try
        End If
        MyBase.Start()
    End Sub

    Public Overrides Sub [Stop]()
        MyBase.Stop()
    End Sub

    Public Property CreateRegistryKeys() As Boolean
        Get
            If _createRegistryKeys = Nothing Then
                _createRegistryKeys = getEnumSetting(Enumerations2.HandlerType.Olympus4000.ToString, "CreateRegKeys", GetType(YesNoOption), YesNoOption.Yes)
            End If
            Return YesNoOptionToBoolean(_createRegistryKeys)
        End Get
        Set(ByVal value As Boolean)
            ' The setter updates the cache and writes the value straight back to the settings
            ' store under its enum name.
            _createRegistryKeys = BooleanToYesNoOption(value)
            SetSetting(Enumerations2.HandlerType.Olympus4000.ToString, "CreateRegKeys", _createRegistryKeys.ToString)
        End Set
    End Property


End Class

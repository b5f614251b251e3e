Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings (Settings.settings): the catalog folder last opened, kept per user.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property LastCatalogPath() As String
            Get
                Return CType(Me("LastCatalogPath"), String)
            End Get
            Set(ByVal value As String)
                Me("LastCatalogPath") = value
            End Set
        End Property

        ''' <summary>
        ''' Mono's settings provider has no GetPreviousVersion (NotImplementedException); there it
        ''' answers as where no earlier version of the program was installed: Nothing.
        ''' </summary>
        Public Shadows Function GetPreviousVersion(ByVal propertyName As String) As Object
            Try
                Return MyBase.GetPreviousVersion(propertyName)
            Catch ex As NotImplementedException
                Return Nothing
            End Try
        End Function
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.SlingshotCatalogViewer.My.MySettings
            Get
                Return Global.SlingshotCatalogViewer.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

' Gives shared access to the registration name and company, plus a per-instance Ignore flag, each
' stored under the Registration section through the Config getSetting, getEnumSetting and
' SetSetting calls. Each value is cached in a field after its first read.
Option Strict On
Imports IxneLia.SharedCode2.Config
Namespace ProductRegistration
''' <summary>
''' RegistrationInfo is used to store user information (name, company) used by the application
''' </summary>
Public Class RegistrationInfo

    Private Shared _name As String 'user name
    Private Shared _company As String  'user company


    Public Shared INI_SECTION As String = "Registration"
    Public Shared INI_PARAMETER_NAME As String = "Name"
    Public Shared INI_PARAMETER_COMPANY As String = "Company"
    Public Shared INI_PARAMETER_IGNORE As String = "Ignore"

    Public Shared Property Name() As String
        Get
            ' A cache holding Nothing or an empty string compares equal to "", so a stored empty
            ' name is read again on every get.
            If _name = "" Then
                _name = getSetting(INI_SECTION, INI_PARAMETER_NAME, "")
            End If
            Return _name
        End Get
        Set(ByVal Value As String)
            ' The setting is written before the cache, so if SetSetting throws, the cached name
            ' keeps its old value.
            SetSetting(INI_SECTION, INI_PARAMETER_NAME, Value)
            _name = Value
        End Set
    End Property

    Public Shared Property Company() As String
        Get
            If _company = "" Then
                _company = getSetting(INI_SECTION, INI_PARAMETER_COMPANY, "")
            End If
            Return _company
        End Get
        Set(ByVal Value As String)
            SetSetting(INI_SECTION, INI_PARAMETER_COMPANY, Value)
            _company = Value
        End Set
    End Property

    Private _ignore As YesNoOption 'whether registration is ignored
    Public Property Ignore() As Boolean 'do not show registration form
        Get
            ' Read on first use with No as the default. The setter stores the enum name from
            ' ToString as the setting text.
            If _ignore = YesNoOption.Undefined Then
                _ignore = CType(getEnumSetting(INI_SECTION, INI_PARAMETER_IGNORE, GetType(YesNoOption), YesNoOption.No), YesNoOption)
            End If
            Return YesNoOptionToBoolean(_ignore)
        End Get
        Set(ByVal Value As Boolean)
            _ignore = BooleanToYesNoOption(Value)
            SetSetting(INI_SECTION, INI_PARAMETER_IGNORE, _ignore.ToString)
        End Set
    End Property

End Class
End Namespace

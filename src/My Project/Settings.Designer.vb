Option Strict On
Option Explicit On

Namespace My

    ' The program's user settings (Settings.settings): all user-scoped, saved by My.Settings.Save().
    <Global.System.Configuration.SettingsProvider(GetType(Global.System.Configuration.LocalFileSettingsProvider))> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ' Mono writes a setting that still holds its default value as an empty value, which reads
        ' back wrong; assigning each value to itself before saving stores it as it is.
        Protected Overrides Sub OnSettingsSaving(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs)
            For Each Setting As Global.System.Configuration.SettingsProperty In Me.Properties
                Me(Setting.Name) = Me(Setting.Name)
            Next
            MyBase.OnSettingsSaving(sender, e)
        End Sub

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property UseBinaryFiles() As Integer
            Get
                Return CType(Me("UseBinaryFiles"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("UseBinaryFiles") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SaveIndexFile() As Integer
            Get
                Return CType(Me("SaveIndexFile"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SaveIndexFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property AutoAverage() As Integer
            Get
                Return CType(Me("AutoAverage"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("AutoAverage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
        Public Property PowerReference() As Integer
            Get
                Return CType(Me("PowerReference"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PowerReference") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property LastTriggerTimeStamp() As Long
            Get
                Return CType(Me("LastTriggerTimeStamp"), Long)
            End Get
            Set(ByVal value As Long)
                Me("LastTriggerTimeStamp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property PowerThreshForSOPTRig() As Integer
            Get
                Return CType(Me("PowerThreshForSOPTRig"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PowerThreshForSOPTRig") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property PreTriggerRatio() As Integer
            Get
                Return CType(Me("PreTriggerRatio"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PreTriggerRatio") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property LastIpAddress() As String
            Get
                Return CType(Me("LastIpAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("LastIpAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property LastConnectedByLAN() As Boolean
            Get
                Return CType(Me("LastConnectedByLAN"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LastConnectedByLAN") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property LogFilePathIsApp() As Integer
            Get
                Return CType(Me("LogFilePathIsApp"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LogFilePathIsApp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property TimestampIsUTC() As Integer
            Get
                Return CType(Me("TimestampIsUTC"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TimestampIsUTC") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SubDirs() As Integer
            Get
                Return CType(Me("SubDirs"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SubDirs") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property LastRegWasCyclic() As Boolean
            Get
                Return CType(Me("LastRegWasCyclic"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LastRegWasCyclic") = value
            End Set
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.PM1000.My.MySettings
            Get
                Return Global.PM1000.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property TopMostCheck() As Boolean
            Get
                Return CType(Me("TopMostCheck"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("TopMostCheck") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ColumnsInfo() As String
            Get
                Return CType(Me("ColumnsInfo"), String)
            End Get
            Set(ByVal value As String)
                Me("ColumnsInfo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("220")> _
        Public Property SplitterPos() As Integer
            Get
                Return CType(Me("SplitterPos"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SplitterPos") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("9090")> _
        Public Property PortNumber() As Integer
            Get
                Return CType(Me("PortNumber"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PortNumber") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.QuataRo.Obneren.CollectorsMonitoring.My.MySettings
            Get
                Return Global.QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

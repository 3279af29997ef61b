Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
        Public Property DataPreviewMaxRows() As Integer
            Get
                Return CType(Me("DataPreviewMaxRows"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("DataPreviewMaxRows") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MRU() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("MRU"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("MRU") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{Web Connection Error}")> _
        Public Property WebErrorMessage() As String
            Get
                Return CType(Me("WebErrorMessage"), String)
            End Get
            Set(ByVal value As String)
                Me("WebErrorMessage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("http://www.project-site.example/")> _
        Public Property ProjectWebsite() As String
            Get
                Return CType(Me("ProjectWebsite"), String)
            End Get
            Set(ByVal value As String)
                Me("ProjectWebsite") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("data-erros-[Format(Now,'yyyy-MM-dd-hh-mm-ss')].htm")> _
        Public Property DefaultDataErrorsLog() As String
            Get
                Return CType(Me("DefaultDataErrorsLog"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultDataErrorsLog") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("execution-errors-[Format(Now,'yyyy-MM-dd-hh-mm-ss')].htm")> _
        Public Property DefaultExecutionLog() As String
            Get
                Return CType(Me("DefaultExecutionLog"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultExecutionLog") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("valid-[Format(Now, 'yyyy-MM-dd-hh-mm-ss')].txt")> _
        Public Property DefaultSaveToPath() As String
            Get
                Return CType(Me("DefaultSaveToPath"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultSaveToPath") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.FlatFileChecker.My.MySettings
            Get
                Return Global.FlatFileChecker.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

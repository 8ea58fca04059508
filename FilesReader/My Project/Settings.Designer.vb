Namespace My

    ''' <summary>
    ''' FilesReader's user settings (Settings.settings): the scan folder and the options of the CSV
    ''' export tabs. ApplicationForm.Init reads them and ExitApp saves them.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGenerated()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared _defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return _defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property ScanPath() As String
            Get
                Return CType(Me("ScanPath"), String)
            End Get
            Set(value As String)
                Me("ScanPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property ScanSOLIDWORKS() As Boolean
            Get
                Return CType(Me("ScanSOLIDWORKS"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ScanSOLIDWORKS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SWScanParts() As Boolean
            Get
                Return CType(Me("SWScanParts"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWScanParts") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SWScanAssemblies() As Boolean
            Get
                Return CType(Me("SWScanAssemblies"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWScanAssemblies") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SWScanDrawings() As Boolean
            Get
                Return CType(Me("SWScanDrawings"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWScanDrawings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property SWWithDrawingRevisionTable() As Boolean
            Get
                Return CType(Me("SWWithDrawingRevisionTable"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithDrawingRevisionTable") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SWWithReferences() As Boolean
            Get
                Return CType(Me("SWWithReferences"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithReferences") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property SWWithPoolFolder() As Boolean
            Get
                Return CType(Me("SWWithPoolFolder"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithPoolFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property SWPoolFolder() As String
            Get
                Return CType(Me("SWPoolFolder"), String)
            End Get
            Set(value As String)
                Me("SWPoolFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SWWithProperties() As Boolean
            Get
                Return CType(Me("SWWithProperties"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithProperties") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property SWPropertiesFilter() As String
            Get
                Return CType(Me("SWPropertiesFilter"), String)
            End Get
            Set(value As String)
                Me("SWPropertiesFilter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property SWWithConfigurations() As Boolean
            Get
                Return CType(Me("SWWithConfigurations"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithConfigurations") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SWWithVersions() As Boolean
            Get
                Return CType(Me("SWWithVersions"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithVersions") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property SWWithPreView() As Boolean
            Get
                Return CType(Me("SWWithPreView"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithPreView") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property SWWithCutlistItems() As Boolean
            Get
                Return CType(Me("SWWithCutlistItems"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SWWithCutlistItems") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property ScanInventor() As Boolean
            Get
                Return CType(Me("ScanInventor"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ScanInventor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property InvWithReferences() As Boolean
            Get
                Return CType(Me("InvWithReferences"), Boolean)
            End Get
            Set(value As Boolean)
                Me("InvWithReferences") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property InvPropertiesFilter() As String
            Get
                Return CType(Me("InvPropertiesFilter"), String)
            End Get
            Set(value As String)
                Me("InvPropertiesFilter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property InvWithVersions() As Boolean
            Get
                Return CType(Me("InvWithVersions"), Boolean)
            End Get
            Set(value As Boolean)
                Me("InvWithVersions") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property ScanSolidEdge() As Boolean
            Get
                Return CType(Me("ScanSolidEdge"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ScanSolidEdge") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property SEWithReferences() As Boolean
            Get
                Return CType(Me("SEWithReferences"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SEWithReferences") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property SEPropertiesFilter() As String
            Get
                Return CType(Me("SEPropertiesFilter"), String)
            End Get
            Set(value As String)
                Me("SEPropertiesFilter") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.FilesReader.My.MySettings
            Get
                Return Global.FilesReader.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace

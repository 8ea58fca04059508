Namespace My.Resources

    ''' <summary>
    ''' The framework's localised texts, read from Language.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCode(), Global.System.Runtime.CompilerServices.CompilerGenerated()>
    Friend Module Language

        Private _resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("SOLROTIA.FrameWork.Common.Language", GetType(Language).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Button_Cancel() As String
            Get
                Return ResourceManager.GetString("Button_Cancel", Culture)
            End Get
        End Property

        Friend ReadOnly Property Button_Close() As String
            Get
                Return ResourceManager.GetString("Button_Close", Culture)
            End Get
        End Property

        Friend ReadOnly Property Button_OK() As String
            Get
                Return ResourceManager.GetString("Button_OK", Culture)
            End Get
        End Property

        Friend ReadOnly Property Button_Register() As String
            Get
                Return ResourceManager.GetString("Button_Register", Culture)
            End Get
        End Property

        Friend ReadOnly Property Button_RegisterOffline() As String
            Get
                Return ResourceManager.GetString("Button_RegisterOffline", Culture)
            End Get
        End Property

        Friend ReadOnly Property Button_RegisterOnline() As String
            Get
                Return ResourceManager.GetString("Button_RegisterOnline", Culture)
            End Get
        End Property

        Friend ReadOnly Property License_Register_Failed() As String
            Get
                Return ResourceManager.GetString("License_Register_Failed", Culture)
            End Get
        End Property

        Friend ReadOnly Property License_Register_Ok() As String
            Get
                Return ResourceManager.GetString("License_Register_Ok", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_Application() As String
            Get
                Return ResourceManager.GetString("Register_Application", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_License() As String
            Get
                Return ResourceManager.GetString("Register_License", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_LicenseUsed_AzureAD() As String
            Get
                Return ResourceManager.GetString("Register_LicenseUsed_AzureAD", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_LicenseUsed_Domain() As String
            Get
                Return ResourceManager.GetString("Register_LicenseUsed_Domain", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_LicenseUsed_Pc() As String
            Get
                Return ResourceManager.GetString("Register_LicenseUsed_Pc", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_LicenseUsed_WrongKey() As String
            Get
                Return ResourceManager.GetString("Register_LicenseUsed_WrongKey", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_Requestcode() As String
            Get
                Return ResourceManager.GetString("Register_Requestcode", Culture)
            End Get
        End Property

        Friend ReadOnly Property Register_Title() As String
            Get
                Return ResourceManager.GetString("Register_Title", Culture)
            End Get
        End Property

        Friend ReadOnly Property SecondsShort() As String
            Get
                Return ResourceManager.GetString("SecondsShort", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_DatabaseMustNotEmpty() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_DatabaseMustNotEmpty", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_DatabaseNotExists() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_DatabaseNotExists", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_MaintablesNotExists() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_MaintablesNotExists", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_MoreThanOneSpecified() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_MoreThanOneSpecified", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_ServerMustNotEmpty() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_ServerMustNotEmpty", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_VersionIsNull() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_VersionIsNull", Culture)
            End Get
        End Property

        Friend ReadOnly Property SolrotiaTools_Msg_WrongSolrotiaToolEnumeration() As String
            Get
                Return ResourceManager.GetString("SolrotiaTools_Msg_WrongSolrotiaToolEnumeration", Culture)
            End Get
        End Property

        Friend ReadOnly Property Version() As String
            Get
                Return ResourceManager.GetString("Version", Culture)
            End Get
        End Property

    End Module

End Namespace

Namespace My.Resources

    ''' <summary>
    ''' The framework's HTML templates for the about box, read from Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCode(), Global.System.Runtime.CompilerServices.CompilerGenerated()>
    Friend Module Resources

        Private _resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("SOLROTIA.FrameWork.Common.Resources", GetType(Resources).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Leer_HTML() As String
            Get
                Return ResourceManager.GetString("Leer_HTML", Culture)
            End Get
        End Property

        Friend ReadOnly Property AGB_de_HTML() As String
            Get
                Return ResourceManager.GetString("AGB_de_HTML", Culture)
            End Get
        End Property

        Friend ReadOnly Property AGB_at_HTML() As String
            Get
                Return ResourceManager.GetString("AGB_at_HTML", Culture)
            End Get
        End Property

        Friend ReadOnly Property AGB_ch_HTML() As String
            Get
                Return ResourceManager.GetString("AGB_ch_HTML", Culture)
            End Get
        End Property

    End Module

End Namespace

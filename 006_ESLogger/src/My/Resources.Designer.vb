Namespace My.Resources

    ''' <summary>
    ''' The window's texts (My/Resources.resx: neutral Japanese; .en and .zh-CHS satellites).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ESLogger.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property IDS_FORM_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FORM_TITLE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IDS_MSG_INIT_ERR_FILE() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_INIT_ERR_FILE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IDS_SETTINGS() As String
            Get
                Return ResourceManager.GetString("IDS_SETTINGS", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

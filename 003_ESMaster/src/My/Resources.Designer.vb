Namespace My.Resources

    ''' <summary>
    ''' The program's strings (Resources.resx, with its .en and .zh-CHS satellites).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ESMaster.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property FONT_NAME() As String
            Get
                Return ResourceManager.GetString("FONT_NAME", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_FILE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_FILE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_EXIT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_EXIT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_OPTION() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_OPTION", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_SETSERVER() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_SETSERVER", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_DISPCLIENT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_DISPCLIENT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_HELP() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_HELP", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_MENU_VER() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_MENU_VER", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_CNMENU_DISP() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_CNMENU_DISP", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_CNMENU_VER() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_CNMENU_VER", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_CNMENU_EXIT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_CNMENU_EXIT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_RD_NETWORK() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_RD_NETWORK", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_MAIN_RD_DEVICE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_MAIN_RD_DEVICE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_BTN_OK() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_BTN_OK", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_BTN_CANSEL() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_BTN_CANSEL", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_FORMAT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_FORMAT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_PROTOCOL() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_PROTOCOL", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_TCPIP() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_TCPIP", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_USB() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_USB", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_TEST() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_TEST", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_KISYU() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_KISYU", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_GRP_COM() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_GRP_COM", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_FORMAT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_FORMAT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_IPADDRESS() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_IPADDRESS", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_IPPORT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_IPPORT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_USBPORT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_USBPORT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_TESTCH() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_TESTCH", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_KISYU() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_KISYU", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_LBL_COM() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_LBL_COM", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_CHK_TEST() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_CHK_TEST", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETCLIENT_CMB_ES() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETCLIENT_CMB_ES", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETSERVER_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETSERVER_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETSERVER_GRP_IPPORT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETSERVER_GRP_IPPORT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETSERVER_LBL_IPPORT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETSERVER_LBL_IPPORT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETSERVER_BTN_OK() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETSERVER_BTN_OK", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_SETSERVER_BTN_CANSEL() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_SETSERVER_BTN_CANSEL", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_INIT_ERR_FILE() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_INIT_ERR_FILE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ERR_SERVER() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ERR_SERVER", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ERR_RANGE() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ERR_RANGE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ERR_NUM() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ERR_NUM", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_CNCT_ERR() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_CNCT_ERR", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_CNCT_ERR_NONSUPO_DEVICE() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_CNCT_ERR_NONSUPO_DEVICE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_LABELEDIT_NG() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_LABELEDIT_NG", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_STARTING() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_STARTING", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_ERR() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_ERR", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_ERR_OPEN() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_ERR_OPEN", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_ERR_TIMEOUT() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_ERR_TIMEOUT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_FMT_ERR_HEADER() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_FMT_ERR_HEADER", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_FMT_ERR_RESPONSE() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_FMT_ERR_RESPONSE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_FMT_ERR_BCC() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_FMT_ERR_BCC", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_FINS() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_FINS", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_PARITY() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_PARITY", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_FRAMING() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_FRAMING", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_OVERRAN() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_OVERRAN", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_BCC() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_BCC", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_FORMAT() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_FORMAT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_SUBADDRESS() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_SUBADDRESS", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_COM_RES_ERR_FRAME() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_COM_RES_ERR_FRAME", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ESCOM_FMT_ERR_FORMAT() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ESCOM_FMT_ERR_FORMAT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ESCOM_FMT_ERR_SIZE() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ESCOM_FMT_ERR_SIZE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ESCOM_FMT_ERR_CRC() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ESCOM_FMT_ERR_CRC", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ESCOM_RES_ERR_FROM() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ESCOM_RES_ERR_FROM", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ESCOM_RES_ERR_HARD() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ESCOM_RES_ERR_HARD", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_MSG_ESCOM_RES_ERR_NONSUPO() As String
            Get
                Return ResourceManager.GetString("IDS_MSG_ESCOM_RES_ERR_NONSUPO", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING_USB() As String
            Get
                Return ResourceManager.GetString("IDS_STRING_USB", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING_COM() As String
            Get
                Return ResourceManager.GetString("IDS_STRING_COM", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING_TEST() As String
            Get
                Return ResourceManager.GetString("IDS_STRING_TEST", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING_NOTIFY_PORTNO() As String
            Get
                Return ResourceManager.GetString("IDS_STRING_NOTIFY_PORTNO", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_CNCTSTATUS_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_CNCTSTATUS_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_CNCTSTATUS_CONNECTING() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_CNCTSTATUS_CONNECTING", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_PROGRESS_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_PROGRESS_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_PROGRESS_BTN_CANSEL() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_PROGRESS_BTN_CANSEL", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_ABOUT_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_ABOUT_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_ABOUT_VERSION() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_ABOUT_VERSION", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_ABOUT_BTN_OK() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_ABOUT_BTN_OK", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_DISPCLIENT_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_DISPCLIENT_TITLE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_DISPCLIENT_BTN_ADD() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_DISPCLIENT_BTN_ADD", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_DISPCLIENT_BTN_EDIT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_DISPCLIENT_BTN_EDIT", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_DISPCLIENT_BTN_DEL() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_DISPCLIENT_BTN_DEL", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_DISPCLIENT_BTN_CLOSE() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_DISPCLIENT_BTN_CLOSE", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property IDS_FRM_DISPCLIENT_UNCONNECT() As String
            Get
                Return ResourceManager.GetString("IDS_FRM_DISPCLIENT_UNCONNECT", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

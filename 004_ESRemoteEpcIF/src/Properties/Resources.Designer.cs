namespace ESRemoteEpcIF.Properties {
    // Strongly typed access to Properties/Resources.resx (neutral Japanese; .en and .zh-CHS satellites).
    internal class Resources {
        private static System.Resources.ResourceManager resourceMan;
        private static System.Globalization.CultureInfo resourceCulture;

        internal static System.Resources.ResourceManager ResourceManager {
            get {
                if (resourceMan == null) resourceMan = new System.Resources.ResourceManager("ESRemoteEpcIF.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string EXC_EPCCONTROL_EXEC_ERR { get { return ResourceManager.GetString("EXC_EPCCONTROL_EXEC_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_CLRALM_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_CLRALM_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_CLRERR_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_CLRERR_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_GETSTATUS_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_GETSTATUS_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_GETTIME_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_GETTIME_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_GETVER_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_GETVER_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_READSETTING_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_READSETTING_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_RESET_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_RESET_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_SETMODE_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_SETMODE_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_SETTIME_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_SETTIME_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_START_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_START_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_STOP_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_STOP_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_WRITEDATA_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_WRITEDATA_ERR", resourceCulture); } }
        internal static string EXC_EPCIFCOMMAND_WRITESETTING_ERR { get { return ResourceManager.GetString("EXC_EPCIFCOMMAND_WRITESETTING_ERR", resourceCulture); } }
        internal static string IDS_EQUO_ERROR_COM { get { return ResourceManager.GetString("IDS_EQUO_ERROR_COM", resourceCulture); } }
        internal static string IDS_MSG_ALM_CLEAR { get { return ResourceManager.GetString("IDS_MSG_ALM_CLEAR", resourceCulture); } }
        internal static string IDS_MSG_COMMAND { get { return ResourceManager.GetString("IDS_MSG_COMMAND", resourceCulture); } }
        internal static string IDS_MSG_CONNECT_END { get { return ResourceManager.GetString("IDS_MSG_CONNECT_END", resourceCulture); } }
        internal static string IDS_MSG_CONNECT_START { get { return ResourceManager.GetString("IDS_MSG_CONNECT_START", resourceCulture); } }
        internal static string IDS_MSG_DISCONNECT { get { return ResourceManager.GetString("IDS_MSG_DISCONNECT", resourceCulture); } }
        internal static string IDS_MSG_DISCONNECT_END { get { return ResourceManager.GetString("IDS_MSG_DISCONNECT_END", resourceCulture); } }
        internal static string IDS_MSG_DISCONNECT_START { get { return ResourceManager.GetString("IDS_MSG_DISCONNECT_START", resourceCulture); } }
        internal static string IDS_MSG_ERR_CLEAR { get { return ResourceManager.GetString("IDS_MSG_ERR_CLEAR", resourceCulture); } }
        internal static string IDS_MSG_MODE_SET { get { return ResourceManager.GetString("IDS_MSG_MODE_SET", resourceCulture); } }
        internal static string IDS_MSG_OUTPUT { get { return ResourceManager.GetString("IDS_MSG_OUTPUT", resourceCulture); } }
        internal static string IDS_MSG_READ { get { return ResourceManager.GetString("IDS_MSG_READ", resourceCulture); } }
        internal static string IDS_MSG_REC_START { get { return ResourceManager.GetString("IDS_MSG_REC_START", resourceCulture); } }
        internal static string IDS_MSG_REC_STOP { get { return ResourceManager.GetString("IDS_MSG_REC_STOP", resourceCulture); } }
        internal static string IDS_MSG_RESET { get { return ResourceManager.GetString("IDS_MSG_RESET", resourceCulture); } }
        internal static string IDS_MSG_STATUS_ERROR { get { return ResourceManager.GetString("IDS_MSG_STATUS_ERROR", resourceCulture); } }
        internal static string IDS_MSG_STATUS_FTP { get { return ResourceManager.GetString("IDS_MSG_STATUS_FTP", resourceCulture); } }
        internal static string IDS_MSG_STATUS_GET { get { return ResourceManager.GetString("IDS_MSG_STATUS_GET", resourceCulture); } }
        internal static string IDS_MSG_STATUS_GET_ERROR { get { return ResourceManager.GetString("IDS_MSG_STATUS_GET_ERROR", resourceCulture); } }
        internal static string IDS_MSG_STATUS_KM_SETTINGS { get { return ResourceManager.GetString("IDS_MSG_STATUS_KM_SETTINGS", resourceCulture); } }
        internal static string IDS_MSG_STATUS_MONITOR { get { return ResourceManager.GetString("IDS_MSG_STATUS_MONITOR", resourceCulture); } }
        internal static string IDS_MSG_STATUS_REC { get { return ResourceManager.GetString("IDS_MSG_STATUS_REC", resourceCulture); } }
        internal static string IDS_MSG_STATUS_SETTING_COM { get { return ResourceManager.GetString("IDS_MSG_STATUS_SETTING_COM", resourceCulture); } }
        internal static string IDS_MSG_STATUS_SETTING_KEY { get { return ResourceManager.GetString("IDS_MSG_STATUS_SETTING_KEY", resourceCulture); } }
        internal static string IDS_MSG_TIME_GET { get { return ResourceManager.GetString("IDS_MSG_TIME_GET", resourceCulture); } }
        internal static string IDS_MSG_TIME_SET { get { return ResourceManager.GetString("IDS_MSG_TIME_SET", resourceCulture); } }
        internal static string IDS_MSG_VERSION_GET { get { return ResourceManager.GetString("IDS_MSG_VERSION_GET", resourceCulture); } }
        internal static string IDS_MSG_WRITE { get { return ResourceManager.GetString("IDS_MSG_WRITE", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1 { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM2 { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM2", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_CHILD_UNIT { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_CHILD_UNIT", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_CONVERSION_FACTOR { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_CONVERSION_FACTOR", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21 { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_END_TIMER_SPAN { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_END_TIMER_SPAN", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_END_TIMER_TIME { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_END_TIMER_TIME", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_LOWCUT_CURRENT_RATE { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_LOWCUT_CURRENT_RATE", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_POWER_FACTOR { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_POWER_FACTOR", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_RATING_PRIMARY_CURRENT { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_RATING_PRIMARY_CURRENT", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_START_TIMER_TIME { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_START_TIMER_TIME", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_TARGET_VOLTAGE { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_TARGET_VOLTAGE", resourceCulture); } }
        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_UNIT_OFFSET { get { return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_UNIT_OFFSET", resourceCulture); } }
        internal static string STR_CMD_CLRALM { get { return ResourceManager.GetString("STR_CMD_CLRALM", resourceCulture); } }
        internal static string STR_CMD_CLRERR { get { return ResourceManager.GetString("STR_CMD_CLRERR", resourceCulture); } }
        internal static string STR_CMD_GETSTATUS { get { return ResourceManager.GetString("STR_CMD_GETSTATUS", resourceCulture); } }
        internal static string STR_CMD_GETTIME { get { return ResourceManager.GetString("STR_CMD_GETTIME", resourceCulture); } }
        internal static string STR_CMD_GETVER { get { return ResourceManager.GetString("STR_CMD_GETVER", resourceCulture); } }
        internal static string STR_CMD_READSETTING { get { return ResourceManager.GetString("STR_CMD_READSETTING", resourceCulture); } }
        internal static string STR_CMD_RESET { get { return ResourceManager.GetString("STR_CMD_RESET", resourceCulture); } }
        internal static string STR_CMD_SETMODE { get { return ResourceManager.GetString("STR_CMD_SETMODE", resourceCulture); } }
        internal static string STR_CMD_SETTIME { get { return ResourceManager.GetString("STR_CMD_SETTIME", resourceCulture); } }
        internal static string STR_CMD_START { get { return ResourceManager.GetString("STR_CMD_START", resourceCulture); } }
        internal static string STR_CMD_STOP { get { return ResourceManager.GetString("STR_CMD_STOP", resourceCulture); } }
        internal static string STR_CMD_WRITEDATA { get { return ResourceManager.GetString("STR_CMD_WRITEDATA", resourceCulture); } }
        internal static string STR_CMD_WRITESETTING { get { return ResourceManager.GetString("STR_CMD_WRITESETTING", resourceCulture); } }
    }
}

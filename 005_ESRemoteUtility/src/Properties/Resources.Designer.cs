namespace ESRemoteUtility.Properties {
    using System.Globalization;
    
    [System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [System.Diagnostics.DebuggerNonUserCode]
    internal class Resources {
        
        private static System.Resources.ResourceManager resourceMan;
        
        private static System.Globalization.CultureInfo resourceCulture;
        
        internal Resources() {
        }

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    System.Resources.ResourceManager manager = new System.Resources.ResourceManager("ESRemoteUtility.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = manager;
                }
                return resourceMan;
            }
        }

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static string EXC_EPCCONTROL_EXEC_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCCONTROL_EXEC_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_CLRALM_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_CLRALM_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_CLRERR_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_CLRERR_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_GETSTATUS_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_GETSTATUS_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_GETTIME_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_GETTIME_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_GETVER_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_GETVER_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_READSETTING_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_READSETTING_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_RESET_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_RESET_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_SETMODE_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_SETMODE_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_SETTIME_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_SETTIME_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_START_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_START_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_STOP_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_STOP_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_WRITEDATA_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_WRITEDATA_ERR", resourceCulture);
            }
        }

        internal static string EXC_EPCIFCOMMAND_WRITESETTING_ERR {
            get {
                return ResourceManager.GetString("EXC_EPCIFCOMMAND_WRITESETTING_ERR", resourceCulture);
            }
        }

        internal static string EXC_ESMIF_SEND_CMD_ERR {
            get {
                return ResourceManager.GetString("EXC_ESMIF_SEND_CMD_ERR", resourceCulture);
            }
        }

        internal static string EXC_ESMIF_START_ESM_ERR {
            get {
                return ResourceManager.GetString("EXC_ESMIF_START_ESM_ERR", resourceCulture);
            }
        }

        internal static string EXC_FRMMAIN_MNU_LOAD_FORMAT_ERR {
            get {
                return ResourceManager.GetString("EXC_FRMMAIN_MNU_LOAD_FORMAT_ERR", resourceCulture);
            }
        }

        internal static string IDS_DLG_OPEN_FILTER {
            get {
                return ResourceManager.GetString("IDS_DLG_OPEN_FILTER", resourceCulture);
            }
        }

        internal static string IDS_DLG_OPEN_TITLE {
            get {
                return ResourceManager.GetString("IDS_DLG_OPEN_TITLE", resourceCulture);
            }
        }

        internal static string IDS_DLG_SAVE_FILTER {
            get {
                return ResourceManager.GetString("IDS_DLG_SAVE_FILTER", resourceCulture);
            }
        }

        internal static string IDS_DLG_SAVE_TITLE {
            get {
                return ResourceManager.GetString("IDS_DLG_SAVE_TITLE", resourceCulture);
            }
        }

        internal static string IDS_EQUO_ALARM_LOWER {
            get {
                return ResourceManager.GetString("IDS_EQUO_ALARM_LOWER", resourceCulture);
            }
        }

        internal static string IDS_EQUO_ALARM_NONE {
            get {
                return ResourceManager.GetString("IDS_EQUO_ALARM_NONE", resourceCulture);
            }
        }

        internal static string IDS_EQUO_ALARM_OCCUR {
            get {
                return ResourceManager.GetString("IDS_EQUO_ALARM_OCCUR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_ALARM_UPPER {
            get {
                return ResourceManager.GetString("IDS_EQUO_ALARM_UPPER", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_ALM_CLEAR {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_ALM_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_ERR_CLEAR {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_ERR_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_REC_START {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_REC_START", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_REC_STOP {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_REC_STOP", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_RESTART {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_RESTART", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_SD_WRITE {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_SD_WRITE", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_SETTING {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_SETTING", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_TIME_SET {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_TIME_SET", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CMD_UPDATE {
            get {
                return ResourceManager.GetString("IDS_EQUO_CMD_UPDATE", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_10M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_10M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_10S {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_10S", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_1M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_1M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_1S {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_1S", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_20M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_20M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_20S {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_20S", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_2M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_2M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_2S {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_2S", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_30M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_30M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_30S {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_30S", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_5M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_5M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_5S {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_5S", resourceCulture);
            }
        }

        internal static string IDS_EQUO_CYCLE_60M {
            get {
                return ResourceManager.GetString("IDS_EQUO_CYCLE_60M", resourceCulture);
            }
        }

        internal static string IDS_EQUO_ERROR_COM {
            get {
                return ResourceManager.GetString("IDS_EQUO_ERROR_COM", resourceCulture);
            }
        }

        internal static string IDS_EQUO_HOLD_OFF {
            get {
                return ResourceManager.GetString("IDS_EQUO_HOLD_OFF", resourceCulture);
            }
        }

        internal static string IDS_EQUO_HOLD_ON {
            get {
                return ResourceManager.GetString("IDS_EQUO_HOLD_ON", resourceCulture);
            }
        }

        internal static string IDS_EQUO_IP_TEST {
            get {
                return ResourceManager.GetString("IDS_EQUO_IP_TEST", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MEAS_AVE {
            get {
                return ResourceManager.GetString("IDS_EQUO_MEAS_AVE", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MEAS_MAX {
            get {
                return ResourceManager.GetString("IDS_EQUO_MEAS_MAX", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MEAS_MIN {
            get {
                return ResourceManager.GetString("IDS_EQUO_MEAS_MIN", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MEAS_NORM {
            get {
                return ResourceManager.GetString("IDS_EQUO_MEAS_NORM", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MODE_NORM {
            get {
                return ResourceManager.GetString("IDS_EQUO_MODE_NORM", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MODE_SLEEP {
            get {
                return ResourceManager.GetString("IDS_EQUO_MODE_SLEEP", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MODEL_DP {
            get {
                return ResourceManager.GetString("IDS_EQUO_MODEL_DP", resourceCulture);
            }
        }

        internal static string IDS_EQUO_MODEL_TH {
            get {
                return ResourceManager.GetString("IDS_EQUO_MODEL_TH", resourceCulture);
            }
        }

        internal static string IDS_EQUO_REC_CONT {
            get {
                return ResourceManager.GetString("IDS_EQUO_REC_CONT", resourceCulture);
            }
        }

        internal static string IDS_EQUO_REC_RING {
            get {
                return ResourceManager.GetString("IDS_EQUO_REC_RING", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_ACCESS_SD {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_ACCESS_SD", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_COM_ERROR {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_COM_ERROR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_ERROR {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_ERROR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_FTP {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_FTP", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_KM_SETTINGS {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_KM_SETTINGS", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_MONITOR {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_MONITOR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_NONE {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_NONE", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_REC {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_REC", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_SETTING_COM {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_SETTING_COM", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_SETTING_KEY {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_SETTING_KEY", resourceCulture);
            }
        }

        internal static string IDS_EQUO_STATUS_TEST {
            get {
                return ResourceManager.GetString("IDS_EQUO_STATUS_TEST", resourceCulture);
            }
        }

        internal static string IDS_EQUO_TIME_CORRECT {
            get {
                return ResourceManager.GetString("IDS_EQUO_TIME_CORRECT", resourceCulture);
            }
        }

        internal static string IDS_EQUO_TIME_GET_ERROR {
            get {
                return ResourceManager.GetString("IDS_EQUO_TIME_GET_ERROR", resourceCulture);
            }
        }

        internal static string IDS_EQUO_TIME_INCORRECT {
            get {
                return ResourceManager.GetString("IDS_EQUO_TIME_INCORRECT", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_BTN_CANCEL {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_BTN_CANCEL", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_BTN_OK {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_BTN_OK", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_LBL1 {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_LBL1", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_LBL2 {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_LBL2", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_TEXTBOXCOLUMN_MODEL_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_TEXTBOXCOLUMN_MODEL_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_ERRDLG_TOOSTRIPMENUITEM_COPY {
            get {
                return ResourceManager.GetString("IDS_FRM_ERRDLG_TOOSTRIPMENUITEM_COPY", resourceCulture);
            }
        }

        internal static string IDS_FRM_KMX_MODE_FTP {
            get {
                return ResourceManager.GetString("IDS_FRM_KMX_MODE_FTP", resourceCulture);
            }
        }

        internal static string IDS_FRM_KMX_MODE_KM_SETTINGS {
            get {
                return ResourceManager.GetString("IDS_FRM_KMX_MODE_KM_SETTINGS", resourceCulture);
            }
        }

        internal static string IDS_FRM_KMX_MODE_RUN {
            get {
                return ResourceManager.GetString("IDS_FRM_KMX_MODE_RUN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_ALL_CLEAR {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_ALL_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_ALL_SELECT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_ALL_SELECT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_CANCEL {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_CANCEL", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_CMD_SEND {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_CMD_SEND", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_EXIT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_EXIT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_READ_SETTING {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_READ_SETTING", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_STATUS_UPDATE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_STATUS_UPDATE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_BTN_WRITE_SETTING {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_BTN_WRITE_SETTING", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CHECKBOXCOLUMN_TARGET_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CHECKBOXCOLUMN_TARGET_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_ALM_CLEAR {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_ALM_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_ERR_CLEAR {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_ERR_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_REC_START {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_REC_START", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_REC_STOP {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_REC_STOP", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_RESTART {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_RESTART", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_SD_WRITE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_SD_WRITE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_CMB_TIME_SET {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_CMB_TIME_SET", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_AVE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_AVE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_10MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_10MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_10SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_10SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_1MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_1MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_1SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_1SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_20MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_20MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_20SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_20SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_2MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_2MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_2SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_2SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_30MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_30MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_30SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_30SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_5MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_5MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_5SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_5SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_60MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_60MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_ELAPSED_TIME {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_ELAPSED_TIME", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_OFF {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_OFF", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_SPECIFY_TIME {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_SPECIFY_TIME", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_HOLD_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_HOLD_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MAX {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MAX", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MEAS_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MEAS_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_AUTO {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_AUTO", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_MINUTE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_MINUTE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_NORMAL {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_NORMAL", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_MODE_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_MODE_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_NORM {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_NORM", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_REC_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_REC_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_START_TRIGGER_OFF {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_START_TRIGGER_OFF", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_COMBOBOXCOLUMN_START_TRIGGER_SPECIFY_TIME {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_COMBOBOXCOLUMN_START_TRIGGER_SPECIFY_TIME", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_GROUPBOX_CMD_SELECT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_GROUPBOX_CMD_SELECT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_LBL_CMD_SELECT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_LBL_CMD_SELECT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_LBL_SETTING_LIST {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_LBL_SETTING_LIST", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_LBL_STATE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_LBL_STATE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_BTN_READ {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_BTN_READ", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_BTN_SETTING {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_BTN_SETTING", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_BTN_UPDATE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_BTN_UPDATE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_BTN_WRITE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_BTN_WRITE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_ALARM {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_ALARM", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_COMMAND {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_COMMAND", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_COUNT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_COUNT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_CYCLE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_CYCLE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_ERROR {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_ERROR", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_EXECUTE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_EXECUTE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_HOLD {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_HOLD", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_ID {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_ID", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_IP {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_IP", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_LOWER1 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_LOWER1", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_LOWER2 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_LOWER2", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_MEAS {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_MEAS", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_MODE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_MODE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_MODEL {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_MODEL", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_NUMBER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_NUMBER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_REC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_REC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_SELECT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_SELECT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_STATUS {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_STATUS", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_UPPER1 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_UPPER1", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_ITEM_UPPER2 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_ITEM_UPPER2", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_OPERATE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_OPERATE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE_SETTING {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE_SETTING", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TABPAGE1_ITEM_TIME {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TABPAGE1_ITEM_TIME", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_ALARM_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_ALARM_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_COUNT_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_COUNT_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_CYCLE_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_CYCLE_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_ERROR_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_ERROR_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_IP_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_IP_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_LOWER1_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_LOWER1_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_LOWER2_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_LOWER2_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_MODEL_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_MODEL_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_STATUS_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_STATUS_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_TIME_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_TIME_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_UPPER1_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_UPPER1_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TEXTBOXCOLUMN_UPPER2_HEADER {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TEXTBOXCOLUMN_UPPER2_HEADER", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_AUTOSET_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_AUTOSET_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CLOSE_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CLOSE_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CONNECT_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CONNECT_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_10MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_10MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_10SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_10SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_1MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_1MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_1SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_1SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_20MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_20MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_20SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_20SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_2MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_2MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_2SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_2SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_30MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_30MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_30SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_30SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_5MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_5MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_5SEC {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_5SEC", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_60MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_CYCLE_60MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_FILE_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_FILE_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_AVE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_AVE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_MAX {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_MAX", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_MIN {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_MIN", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_NORM {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_MEAS_NORM", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_READ_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_READ_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_SAVE_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_SAVE_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPMENUITEM_SETTING_TEXT {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPMENUITEM_SETTING_TEXT", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_CANCEL {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_CANCEL", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_EXECUTE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_EXECUTE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_GET {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_GET", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_READ {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_READ", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_WRITE {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_WRITE", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLTIPTEXT_LOWER1 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLTIPTEXT_LOWER1", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLTIPTEXT_LOWER2 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLTIPTEXT_LOWER2", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLTIPTEXT_UPPER1 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLTIPTEXT_UPPER1", resourceCulture);
            }
        }

        internal static string IDS_FRM_MAIN_TOOLTIPTEXT_UPPER2 {
            get {
                return ResourceManager.GetString("IDS_FRM_MAIN_TOOLTIPTEXT_UPPER2", resourceCulture);
            }
        }

        internal static string IDS_MSG_ALM_CLEAR {
            get {
                return ResourceManager.GetString("IDS_MSG_ALM_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_MSG_COM_ERR {
            get {
                return ResourceManager.GetString("IDS_MSG_COM_ERR", resourceCulture);
            }
        }

        internal static string IDS_MSG_COMMAND {
            get {
                return ResourceManager.GetString("IDS_MSG_COMMAND", resourceCulture);
            }
        }

        internal static string IDS_MSG_CONNECT_END {
            get {
                return ResourceManager.GetString("IDS_MSG_CONNECT_END", resourceCulture);
            }
        }

        internal static string IDS_MSG_CONNECT_START {
            get {
                return ResourceManager.GetString("IDS_MSG_CONNECT_START", resourceCulture);
            }
        }

        internal static string IDS_MSG_DISCONNECT {
            get {
                return ResourceManager.GetString("IDS_MSG_DISCONNECT", resourceCulture);
            }
        }

        internal static string IDS_MSG_DISCONNECT_END {
            get {
                return ResourceManager.GetString("IDS_MSG_DISCONNECT_END", resourceCulture);
            }
        }

        internal static string IDS_MSG_DISCONNECT_START {
            get {
                return ResourceManager.GetString("IDS_MSG_DISCONNECT_START", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR01 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR01", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR01_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR01_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR02 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR02", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR02_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR02_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR03 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR03", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR03_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR03_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR04 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR04", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR04_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR04_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR05 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR05", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR05_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR05_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR06 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR06", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR06_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR06_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR07 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR07", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR07_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR07_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR08 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR08", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR08_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR08_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR09 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR09", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR09_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR09_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR0A {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR0A", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR0A_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR0A_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR0B {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR0B", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR0B_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR0B_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR10 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR10", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR10_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR10_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR11 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR11", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR11_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR11_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR1100 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR1100", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR1100_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR1100_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR20 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR20", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR20_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR20_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR2000 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR2000", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR2000_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR2000_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR21 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR21", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR21_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR21_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR22 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR22", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR22_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR22_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR23 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR23", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR23_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR23_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR24 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR24", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR24_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR24_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR25 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR25", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR25_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR25_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR26 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR26", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR26_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR26_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3000 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3000", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3000_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3000_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3001 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3001", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3001_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3001_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3002 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3002", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3002_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3002_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3003 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3003", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR3003_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR3003_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR4000 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR4000", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR4000_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR4000_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR4001 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR4001", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR4001_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR4001_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5000 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5000", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5000_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5000_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5001 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5001", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5001_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5001_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5002 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5002", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5002_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5002_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5003 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5003", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5003_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5003_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5100 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5100", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5100_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5100_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5101 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5101", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR5101_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR5101_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR80 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR80", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR80_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR80_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR81 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR81", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR81_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR81_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8100 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8100", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8100_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8100_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8101 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8101", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8101_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8101_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8102 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8102", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8102_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8102_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8103 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8103", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8103_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8103_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8104 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8104", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR8104_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR8104_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR82 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR82", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR82_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR82_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR83 {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR83", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERR83_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERR83_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERRxx {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERRxx", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERRxx_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERRxx_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERRxxxx {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERRxxxx", resourceCulture);
            }
        }

        internal static string IDS_MSG_EQUO_ERRxxxx_NOTE {
            get {
                return ResourceManager.GetString("IDS_MSG_EQUO_ERRxxxx_NOTE", resourceCulture);
            }
        }

        internal static string IDS_MSG_ERR_CLEAR {
            get {
                return ResourceManager.GetString("IDS_MSG_ERR_CLEAR", resourceCulture);
            }
        }

        internal static string IDS_MSG_ERROR {
            get {
                return ResourceManager.GetString("IDS_MSG_ERROR", resourceCulture);
            }
        }

        internal static string IDS_MSG_MODE_SET {
            get {
                return ResourceManager.GetString("IDS_MSG_MODE_SET", resourceCulture);
            }
        }

        internal static string IDS_MSG_OUTPUT {
            get {
                return ResourceManager.GetString("IDS_MSG_OUTPUT", resourceCulture);
            }
        }

        internal static string IDS_MSG_READ {
            get {
                return ResourceManager.GetString("IDS_MSG_READ", resourceCulture);
            }
        }

        internal static string IDS_MSG_REC_START {
            get {
                return ResourceManager.GetString("IDS_MSG_REC_START", resourceCulture);
            }
        }

        internal static string IDS_MSG_REC_STOP {
            get {
                return ResourceManager.GetString("IDS_MSG_REC_STOP", resourceCulture);
            }
        }

        internal static string IDS_MSG_RESET {
            get {
                return ResourceManager.GetString("IDS_MSG_RESET", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_ERROR {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_ERROR", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_FTP {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_FTP", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_GET {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_GET", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_GET_ERROR {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_GET_ERROR", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_MONITOR {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_MONITOR", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_REC {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_REC", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_SETTING_COM {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_SETTING_COM", resourceCulture);
            }
        }

        internal static string IDS_MSG_STATUS_SETTING_KEY {
            get {
                return ResourceManager.GetString("IDS_MSG_STATUS_SETTING_KEY", resourceCulture);
            }
        }

        internal static string IDS_MSG_TIME_GET {
            get {
                return ResourceManager.GetString("IDS_MSG_TIME_GET", resourceCulture);
            }
        }

        internal static string IDS_MSG_TIME_SET {
            get {
                return ResourceManager.GetString("IDS_MSG_TIME_SET", resourceCulture);
            }
        }

        internal static string IDS_MSG_VERSION_GET {
            get {
                return ResourceManager.GetString("IDS_MSG_VERSION_GET", resourceCulture);
            }
        }

        internal static string IDS_MSG_WRITE {
            get {
                return ResourceManager.GetString("IDS_MSG_WRITE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_ALCLEAR_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_ALCLEAR_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_ERRCLEAR_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_ERRCLEAR_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_MODECHANGE_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_MODECHANGE_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_NONE {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_NONE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_RESTART_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_RESTART_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_RESTART_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_RESTART_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_SDWRITE_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_SDWRITE_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_SETTIME_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_SETTIME_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_START_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_START_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_START_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_START_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_COMMAND_STOP_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_COMMAND_STOP_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_SETREAD_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_SETREAD_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_SETWRITE {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_SETWRITE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_SETWRITE_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_SETWRITE_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_SETWRITE_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_SETWRITE_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_SETWRITE_NONE {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_SETWRITE_NONE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_UPDATE_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_UPDATE_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_BTN_UPDATE_NONE {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_BTN_UPDATE_NONE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_END_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_END_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_END_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_END_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_ESM_DISP_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_ESM_DISP_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_ESM_START_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_ESM_START_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_CONNECTSETTING_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_CONNECTSETTING_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_LOAD_ALLERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_LOAD_ALLERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_LOAD_CHECK {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_LOAD_CHECK", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_LOAD_DONE {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_LOAD_DONE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_LOAD_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_LOAD_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_SAVE_DONE {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_SAVE_DONE", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_MNU_SAVE_ERR {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_MNU_SAVE_ERR", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM_DPX21 {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM_DPX21", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM_THX21 {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM_THX21", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1 {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM2 {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM2", resourceCulture);
            }
        }

        internal static string MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21 {
            get {
                return ResourceManager.GetString("MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21", resourceCulture);
            }
        }

        internal static string STR_CMD_CLRALM {
            get {
                return ResourceManager.GetString("STR_CMD_CLRALM", resourceCulture);
            }
        }

        internal static string STR_CMD_CLRERR {
            get {
                return ResourceManager.GetString("STR_CMD_CLRERR", resourceCulture);
            }
        }

        internal static string STR_CMD_GETSTATUS {
            get {
                return ResourceManager.GetString("STR_CMD_GETSTATUS", resourceCulture);
            }
        }

        internal static string STR_CMD_GETTIME {
            get {
                return ResourceManager.GetString("STR_CMD_GETTIME", resourceCulture);
            }
        }

        internal static string STR_CMD_GETVER {
            get {
                return ResourceManager.GetString("STR_CMD_GETVER", resourceCulture);
            }
        }

        internal static string STR_CMD_READSETTING {
            get {
                return ResourceManager.GetString("STR_CMD_READSETTING", resourceCulture);
            }
        }

        internal static string STR_CMD_RESET {
            get {
                return ResourceManager.GetString("STR_CMD_RESET", resourceCulture);
            }
        }

        internal static string STR_CMD_SETMODE {
            get {
                return ResourceManager.GetString("STR_CMD_SETMODE", resourceCulture);
            }
        }

        internal static string STR_CMD_SETTIME {
            get {
                return ResourceManager.GetString("STR_CMD_SETTIME", resourceCulture);
            }
        }

        internal static string STR_CMD_START {
            get {
                return ResourceManager.GetString("STR_CMD_START", resourceCulture);
            }
        }

        internal static string STR_CMD_STOP {
            get {
                return ResourceManager.GetString("STR_CMD_STOP", resourceCulture);
            }
        }

        internal static string STR_CMD_WRITEDATA {
            get {
                return ResourceManager.GetString("STR_CMD_WRITEDATA", resourceCulture);
            }
        }

        internal static string STR_CMD_WRITESETTING {
            get {
                return ResourceManager.GetString("STR_CMD_WRITESETTING", resourceCulture);
            }
        }
    }
}

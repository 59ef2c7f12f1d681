// The application's strings: Resources.resx (neutral, Japanese), Resources.en.resx and Resources.zh-CHS.resx.
namespace EnergyViewer.Properties {

    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (resourceMan == null) {
                    resourceMan = new global::System.Resources.ResourceManager("EnergyViewer.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        private static string Get(string name) {
            return ResourceManager.GetString(name, resourceCulture);
        }

        internal static string IDS_BTN_CANCEL { get { return Get("IDS_BTN_CANCEL"); } }
        internal static string IDS_BTN_CLOSE { get { return Get("IDS_BTN_CLOSE"); } }
        internal static string IDS_BTN_OK { get { return Get("IDS_BTN_OK"); } }
        internal static string IDS_CHECK_OFF_LBL { get { return Get("IDS_CHECK_OFF_LBL"); } }
        internal static string IDS_CHECK_ON_LBL { get { return Get("IDS_CHECK_ON_LBL"); } }
        internal static string IDS_CO2 { get { return Get("IDS_CO2"); } }
        internal static string IDS_CSV_FILTER { get { return Get("IDS_CSV_FILTER"); } }
        internal static string IDS_DATERANGE_DAY_LBL { get { return Get("IDS_DATERANGE_DAY_LBL"); } }
        internal static string IDS_DATERANGE_HOUR_LBL { get { return Get("IDS_DATERANGE_HOUR_LBL"); } }
        internal static string IDS_DATERANGE_MINUTE_LBL { get { return Get("IDS_DATERANGE_MINUTE_LBL"); } }
        internal static string IDS_DATERANGE_MONTH_LBL { get { return Get("IDS_DATERANGE_MONTH_LBL"); } }
        internal static string IDS_DATERANGE_YEAR_LBL { get { return Get("IDS_DATERANGE_YEAR_LBL"); } }
        internal static string IDS_DATE_RANGE { get { return Get("IDS_DATE_RANGE"); } }
        internal static string IDS_FRM_CHANNELSETTING_GRID_COL_KIKI { get { return Get("IDS_FRM_CHANNELSETTING_GRID_COL_KIKI"); } }
        internal static string IDS_FRM_CHANNELSETTING_GRID_COL_LABEL { get { return Get("IDS_FRM_CHANNELSETTING_GRID_COL_LABEL"); } }
        internal static string IDS_FRM_CHANNELSETTING_GRID_COL_PLACE { get { return Get("IDS_FRM_CHANNELSETTING_GRID_COL_PLACE"); } }
        internal static string IDS_FRM_CHANNELSETTING_GRID_COL_RATE { get { return Get("IDS_FRM_CHANNELSETTING_GRID_COL_RATE"); } }
        internal static string IDS_FRM_CHANNELSETTING_GRID_COL_TARGET { get { return Get("IDS_FRM_CHANNELSETTING_GRID_COL_TARGET"); } }
        internal static string IDS_FRM_CHANNELSETTING_LBL { get { return Get("IDS_FRM_CHANNELSETTING_LBL"); } }
        internal static string IDS_FRM_CHANNELSETTING_TITLE_LBL { get { return Get("IDS_FRM_CHANNELSETTING_TITLE_LBL"); } }
        internal static string IDS_FRM_CSVSETTING_ANSI_LBL { get { return Get("IDS_FRM_CSVSETTING_ANSI_LBL"); } }
        internal static string IDS_FRM_CSVSETTING_LBL { get { return Get("IDS_FRM_CSVSETTING_LBL"); } }
        internal static string IDS_FRM_CSVSETTING_UTF8_LBL { get { return Get("IDS_FRM_CSVSETTING_UTF8_LBL"); } }
        internal static string IDS_FRM_CSV_GRAPH_LBL { get { return Get("IDS_FRM_CSV_GRAPH_LBL"); } }
        internal static string IDS_FRM_CSV_GRAPH_RANGE_ALL { get { return Get("IDS_FRM_CSV_GRAPH_RANGE_ALL"); } }
        internal static string IDS_FRM_CSV_GRAPH_RANGE_OUTPUT { get { return Get("IDS_FRM_CSV_GRAPH_RANGE_OUTPUT"); } }
        internal static string IDS_FRM_CSV_GRAPH_RANGE_VIEW { get { return Get("IDS_FRM_CSV_GRAPH_RANGE_VIEW"); } }
        internal static string IDS_FRM_DATATYPESETTING_GRID_COL_DATATYPE { get { return Get("IDS_FRM_DATATYPESETTING_GRID_COL_DATATYPE"); } }
        internal static string IDS_FRM_DATATYPESETTING_GRID_COL_DECIMAL_POINT { get { return Get("IDS_FRM_DATATYPESETTING_GRID_COL_DECIMAL_POINT"); } }
        internal static string IDS_FRM_DATATYPESETTING_GRID_COL_ENERGY { get { return Get("IDS_FRM_DATATYPESETTING_GRID_COL_ENERGY"); } }
        internal static string IDS_FRM_DATATYPESETTING_GRID_COL_LOGARITHMIC { get { return Get("IDS_FRM_DATATYPESETTING_GRID_COL_LOGARITHMIC"); } }
        internal static string IDS_FRM_DATATYPESETTING_GRID_COL_SUMMARY { get { return Get("IDS_FRM_DATATYPESETTING_GRID_COL_SUMMARY"); } }
        internal static string IDS_FRM_DATATYPESETTING_GRID_COL_UNIT { get { return Get("IDS_FRM_DATATYPESETTING_GRID_COL_UNIT"); } }
        internal static string IDS_FRM_DATATYPESETTING_LIST_AVE { get { return Get("IDS_FRM_DATATYPESETTING_LIST_AVE"); } }
        internal static string IDS_FRM_DATATYPESETTING_LIST_MAX { get { return Get("IDS_FRM_DATATYPESETTING_LIST_MAX"); } }
        internal static string IDS_FRM_DATATYPESETTING_LIST_MIN { get { return Get("IDS_FRM_DATATYPESETTING_LIST_MIN"); } }
        internal static string IDS_FRM_DATATYPESETTING_LIST_SUM { get { return Get("IDS_FRM_DATATYPESETTING_LIST_SUM"); } }
        internal static string IDS_FRM_DATATYPE_DELETE_LBL { get { return Get("IDS_FRM_DATATYPE_DELETE_LBL"); } }
        internal static string IDS_FRM_DATATYPE_LBL { get { return Get("IDS_FRM_DATATYPE_LBL"); } }
        internal static string IDS_FRM_MAIN_AXIS_LEFT { get { return Get("IDS_FRM_MAIN_AXIS_LEFT"); } }
        internal static string IDS_FRM_MAIN_AXIS_NONE { get { return Get("IDS_FRM_MAIN_AXIS_NONE"); } }
        internal static string IDS_FRM_MAIN_AXIS_RIGHT { get { return Get("IDS_FRM_MAIN_AXIS_RIGHT"); } }
        internal static string IDS_FRM_MAIN_DATE30 { get { return Get("IDS_FRM_MAIN_DATE30"); } }
        internal static string IDS_FRM_MAIN_DATE60 { get { return Get("IDS_FRM_MAIN_DATE60"); } }
        internal static string IDS_FRM_MAIN_FOLDER_SELECT { get { return Get("IDS_FRM_MAIN_FOLDER_SELECT"); } }
        internal static string IDS_FRM_MAIN_GRID_CHECK { get { return Get("IDS_FRM_MAIN_GRID_CHECK"); } }
        internal static string IDS_FRM_MAIN_GRID_COLOR { get { return Get("IDS_FRM_MAIN_GRID_COLOR"); } }
        internal static string IDS_FRM_MAIN_GRID_KIKI { get { return Get("IDS_FRM_MAIN_GRID_KIKI"); } }
        internal static string IDS_FRM_MAIN_GRID_LABEL { get { return Get("IDS_FRM_MAIN_GRID_LABEL"); } }
        internal static string IDS_FRM_MAIN_GRID_PLACE { get { return Get("IDS_FRM_MAIN_GRID_PLACE"); } }
        internal static string IDS_FRM_MAIN_LBL { get { return Get("IDS_FRM_MAIN_LBL"); } }
        internal static string IDS_FRM_MAIN_MENU_APPEND { get { return Get("IDS_FRM_MAIN_MENU_APPEND"); } }
        internal static string IDS_FRM_MAIN_MENU_COMPARE { get { return Get("IDS_FRM_MAIN_MENU_COMPARE"); } }
        internal static string IDS_FRM_MAIN_MENU_CSV { get { return Get("IDS_FRM_MAIN_MENU_CSV"); } }
        internal static string IDS_FRM_MAIN_MENU_EXIT { get { return Get("IDS_FRM_MAIN_MENU_EXIT"); } }
        internal static string IDS_FRM_MAIN_MENU_FILE { get { return Get("IDS_FRM_MAIN_MENU_FILE"); } }
        internal static string IDS_FRM_MAIN_MENU_HELP { get { return Get("IDS_FRM_MAIN_MENU_HELP"); } }
        internal static string IDS_FRM_MAIN_MENU_MANUAL { get { return Get("IDS_FRM_MAIN_MENU_MANUAL"); } }
        internal static string IDS_FRM_MAIN_MENU_MERGE { get { return Get("IDS_FRM_MAIN_MENU_MERGE"); } }
        internal static string IDS_FRM_MAIN_MENU_NEW { get { return Get("IDS_FRM_MAIN_MENU_NEW"); } }
        internal static string IDS_FRM_MAIN_MENU_OPEN { get { return Get("IDS_FRM_MAIN_MENU_OPEN"); } }
        internal static string IDS_FRM_MAIN_MENU_SAVE { get { return Get("IDS_FRM_MAIN_MENU_SAVE"); } }
        internal static string IDS_FRM_MAIN_MENU_SAVEAS { get { return Get("IDS_FRM_MAIN_MENU_SAVEAS"); } }
        internal static string IDS_FRM_MAIN_MENU_SETTING { get { return Get("IDS_FRM_MAIN_MENU_SETTING"); } }
        internal static string IDS_FRM_MAIN_MENU_TOOL { get { return Get("IDS_FRM_MAIN_MENU_TOOL"); } }
        internal static string IDS_FRM_MAIN_PATTERN_COMP { get { return Get("IDS_FRM_MAIN_PATTERN_COMP"); } }
        internal static string IDS_FRM_MAIN_PATTERN_LBL { get { return Get("IDS_FRM_MAIN_PATTERN_LBL"); } }
        internal static string IDS_FRM_MAIN_PATTERN_STACK { get { return Get("IDS_FRM_MAIN_PATTERN_STACK"); } }
        internal static string IDS_FRM_MAIN_PATTERN_SUM { get { return Get("IDS_FRM_MAIN_PATTERN_SUM"); } }
        internal static string IDS_FRM_MAIN_RANGE_DAY { get { return Get("IDS_FRM_MAIN_RANGE_DAY"); } }
        internal static string IDS_FRM_MAIN_RANGE_HOUR { get { return Get("IDS_FRM_MAIN_RANGE_HOUR"); } }
        internal static string IDS_FRM_MAIN_RANGE_LBL { get { return Get("IDS_FRM_MAIN_RANGE_LBL"); } }
        internal static string IDS_FRM_MAIN_RANGE_MINUTE { get { return Get("IDS_FRM_MAIN_RANGE_MINUTE"); } }
        internal static string IDS_FRM_MAIN_RANGE_MONTH { get { return Get("IDS_FRM_MAIN_RANGE_MONTH"); } }
        internal static string IDS_FRM_MAIN_RANGE_YEAR { get { return Get("IDS_FRM_MAIN_RANGE_YEAR"); } }
        internal static string IDS_FRM_MAIN_VALUE_AVG_LBL { get { return Get("IDS_FRM_MAIN_VALUE_AVG_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_CO2_LBL { get { return Get("IDS_FRM_MAIN_VALUE_CO2_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_MAX_LBL { get { return Get("IDS_FRM_MAIN_VALUE_MAX_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_MIN_LBL { get { return Get("IDS_FRM_MAIN_VALUE_MIN_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_NEXT_DAY_LBL { get { return Get("IDS_FRM_MAIN_VALUE_NEXT_DAY_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_NEXT_MINUTE_LBL { get { return Get("IDS_FRM_MAIN_VALUE_NEXT_MINUTE_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_NEXT_MONTH_LBL { get { return Get("IDS_FRM_MAIN_VALUE_NEXT_MONTH_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_NEXT_TIME_LBL { get { return Get("IDS_FRM_MAIN_VALUE_NEXT_TIME_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_NEXT_YEAR_LBL { get { return Get("IDS_FRM_MAIN_VALUE_NEXT_YEAR_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_PREV_DAY_LBL { get { return Get("IDS_FRM_MAIN_VALUE_PREV_DAY_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_PREV_MINUTE_LBL { get { return Get("IDS_FRM_MAIN_VALUE_PREV_MINUTE_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_PREV_MONTH_LBL { get { return Get("IDS_FRM_MAIN_VALUE_PREV_MONTH_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_PREV_TIME_LBL { get { return Get("IDS_FRM_MAIN_VALUE_PREV_TIME_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_PREV_YEAR_LBL { get { return Get("IDS_FRM_MAIN_VALUE_PREV_YEAR_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_PRICE_LBL { get { return Get("IDS_FRM_MAIN_VALUE_PRICE_LBL"); } }
        internal static string IDS_FRM_MAIN_VALUE_TOTAL_LBL { get { return Get("IDS_FRM_MAIN_VALUE_TOTAL_LBL"); } }
        internal static string IDS_FRM_OPENFILEERROR_LBL { get { return Get("IDS_FRM_OPENFILEERROR_LBL"); } }
        internal static string IDS_FRM_OPENFILEERROR_TEXT { get { return Get("IDS_FRM_OPENFILEERROR_TEXT"); } }
        internal static string IDS_FRM_OPENFILEERROR_TOOLSTRIPMENUITEM_COPY { get { return Get("IDS_FRM_OPENFILEERROR_TOOLSTRIPMENUITEM_COPY"); } }
        internal static string IDS_FRM_SELECTCHANNEL_LBL { get { return Get("IDS_FRM_SELECTCHANNEL_LBL"); } }
        internal static string IDS_FRM_SELECTCHANNEL_TITLE_LBL { get { return Get("IDS_FRM_SELECTCHANNEL_TITLE_LBL"); } }
        internal static string IDS_FRM_SETTING_CHANNEL2_LBL { get { return Get("IDS_FRM_SETTING_CHANNEL2_LBL"); } }
        internal static string IDS_FRM_SETTING_CO21_LBL { get { return Get("IDS_FRM_SETTING_CO21_LBL"); } }
        internal static string IDS_FRM_SETTING_CO22_LBL { get { return Get("IDS_FRM_SETTING_CO22_LBL"); } }
        internal static string IDS_FRM_SETTING_DATATYPE1_LBL { get { return Get("IDS_FRM_SETTING_DATATYPE1_LBL"); } }
        internal static string IDS_FRM_SETTING_DATATYPE2_LBL { get { return Get("IDS_FRM_SETTING_DATATYPE2_LBL"); } }
        internal static string IDS_FRM_SETTING_ENCODE1_LBL { get { return Get("IDS_FRM_SETTING_ENCODE1_LBL"); } }
        internal static string IDS_FRM_SETTING_IMPORT1_LBL { get { return Get("IDS_FRM_SETTING_IMPORT1_LBL"); } }
        internal static string IDS_FRM_SETTING_LBL { get { return Get("IDS_FRM_SETTING_LBL"); } }
        internal static string IDS_FRM_SETTING_PRICE1_LBL { get { return Get("IDS_FRM_SETTING_PRICE1_LBL"); } }
        internal static string IDS_FRM_SETTING_PRICE2_LBL { get { return Get("IDS_FRM_SETTING_PRICE2_LBL"); } }
        internal static string IDS_FRM_SETTING_PRICE3_LBL { get { return Get("IDS_FRM_SETTING_PRICE3_LBL"); } }
        internal static string IDS_FRM_SUMMARY_EXEC_BTN { get { return Get("IDS_FRM_SUMMARY_EXEC_BTN"); } }
        internal static string IDS_FRM_SUMMARY_LBL { get { return Get("IDS_FRM_SUMMARY_LBL"); } }
        internal static string IDS_FRM_SUMMARY_LIST_CHANNEL { get { return Get("IDS_FRM_SUMMARY_LIST_CHANNEL"); } }
        internal static string IDS_FRM_SUMMARY_LIST_CHECK { get { return Get("IDS_FRM_SUMMARY_LIST_CHECK"); } }
        internal static string IDS_FRM_SUMMARY_LIST_END { get { return Get("IDS_FRM_SUMMARY_LIST_END"); } }
        internal static string IDS_FRM_SUMMARY_LIST_KIKI { get { return Get("IDS_FRM_SUMMARY_LIST_KIKI"); } }
        internal static string IDS_FRM_SUMMARY_LIST_NUMBER { get { return Get("IDS_FRM_SUMMARY_LIST_NUMBER"); } }
        internal static string IDS_FRM_SUMMARY_LIST_START { get { return Get("IDS_FRM_SUMMARY_LIST_START"); } }
        internal static string IDS_FRM_SUMMARY_TITLE_LBL { get { return Get("IDS_FRM_SUMMARY_TITLE_LBL"); } }
        internal static string IDS_GRAPH_RANGE_DAILY_LBL { get { return Get("IDS_GRAPH_RANGE_DAILY_LBL"); } }
        internal static string IDS_GRAPH_RANGE_HOURLY_LBL { get { return Get("IDS_GRAPH_RANGE_HOURLY_LBL"); } }
        internal static string IDS_GRAPH_RANGE_MINUTELY_LBL { get { return Get("IDS_GRAPH_RANGE_MINUTELY_LBL"); } }
        internal static string IDS_GRAPH_RANGE_MONTHLY_LBL { get { return Get("IDS_GRAPH_RANGE_MONTHLY_LBL"); } }
        internal static string IDS_GRAPH_RANGE_YEARLY_LBL { get { return Get("IDS_GRAPH_RANGE_YEARLY_LBL"); } }
        internal static string IDS_MONTH_LIST { get { return Get("IDS_MONTH_LIST"); } }
        internal static string IDS_MSG_TITLE_APP { get { return Get("IDS_MSG_TITLE_APP"); } }
        internal static string IDS_MSG_TITLE_WARNING { get { return Get("IDS_MSG_TITLE_WARNING"); } }
        internal static string IDS_MSG_WARNNING01 { get { return Get("IDS_MSG_WARNNING01"); } }
        internal static string IDS_MSG_WARNNING02 { get { return Get("IDS_MSG_WARNNING02"); } }
        internal static string IDS_MSG_WARNNING03 { get { return Get("IDS_MSG_WARNNING03"); } }
        internal static string IDS_MSG_WARNNING04 { get { return Get("IDS_MSG_WARNNING04"); } }
        internal static string IDS_MSG_WARNNING05 { get { return Get("IDS_MSG_WARNNING05"); } }
        internal static string IDS_MSG_WARNNING06 { get { return Get("IDS_MSG_WARNNING06"); } }
        internal static string IDS_MSG_WARNNING07 { get { return Get("IDS_MSG_WARNNING07"); } }
        internal static string IDS_MSG_WARNNING08 { get { return Get("IDS_MSG_WARNNING08"); } }
        internal static string IDS_MSG_WARNNING09 { get { return Get("IDS_MSG_WARNNING09"); } }
        internal static string IDS_MSG_WARNNING10 { get { return Get("IDS_MSG_WARNNING10"); } }
        internal static string IDS_MSG_WARNNING11 { get { return Get("IDS_MSG_WARNNING11"); } }
        internal static string IDS_MSG_WARNNING12 { get { return Get("IDS_MSG_WARNNING12"); } }
        internal static string IDS_MSG_WARNNING13 { get { return Get("IDS_MSG_WARNNING13"); } }
        internal static string IDS_MSG_WARNNING14 { get { return Get("IDS_MSG_WARNNING14"); } }
        internal static string IDS_MSG_WARNNING15 { get { return Get("IDS_MSG_WARNNING15"); } }
        internal static string IDS_MSG_WARNNING16 { get { return Get("IDS_MSG_WARNNING16"); } }
        internal static string IDS_MSG_WARNNING17 { get { return Get("IDS_MSG_WARNNING17"); } }
        internal static string IDS_MSG_WARNNING19 { get { return Get("IDS_MSG_WARNNING19"); } }
        internal static string IDS_MSG_WARNNING20 { get { return Get("IDS_MSG_WARNNING20"); } }
        internal static string IDS_MSG_WARNNING21 { get { return Get("IDS_MSG_WARNNING21"); } }
        internal static string IDS_MSG_WARNNING22 { get { return Get("IDS_MSG_WARNNING22"); } }
        internal static string IDS_MSG_WARNNING24 { get { return Get("IDS_MSG_WARNNING24"); } }
        internal static string IDS_MSG_WARNNING29 { get { return Get("IDS_MSG_WARNNING29"); } }
        internal static string IDS_MSG_WARNNING30 { get { return Get("IDS_MSG_WARNNING30"); } }
        internal static string IDS_PRICE { get { return Get("IDS_PRICE"); } }
        internal static string IDS_PROGRESS_CSV { get { return Get("IDS_PROGRESS_CSV"); } }
        internal static string IDS_PROGRESS_MARGE { get { return Get("IDS_PROGRESS_MARGE"); } }
        internal static string IDS_PROGRESS_SDREAD { get { return Get("IDS_PROGRESS_SDREAD"); } }
        internal static string IDS_PROGRESS_SUMMARY { get { return Get("IDS_PROGRESS_SUMMARY"); } }
        internal static string IDS_XDB_FILTER { get { return Get("IDS_XDB_FILTER"); } }
        internal static string IDS_XDB_SELECT_TITLE { get { return Get("IDS_XDB_SELECT_TITLE"); } }
    }
}

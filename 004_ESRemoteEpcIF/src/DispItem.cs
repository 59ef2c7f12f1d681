/*
 * Defines string keys for the setting items a device row can show, from identity fields such as
 * number, name, serial and IP address through measurement, alarm and recording settings to trigger
 * and timing values. Each string here equals the string of the same-named constant in SourceItem,
 * so a key taken from one class names the same item in the other. SourceItem adds only DEVICE_ID.
 */
namespace ESRemoteEpcIF {
    public static class DispItem {
        /// <summary>
        /// The first four keys also equal RemoteItem's NO, DEVICE_NAME, SERIAL_NO and IP_ADDRESS
        /// values.
        /// </summary>
        public const string NO = "No";
        public const string DEVICE_NAME = "Device_Name";
        public const string SERIAL_NO = "Serial_No";
        public const string IP_ADDRESS = "IP_Address";
        /// <summary>
        /// ColumnName has constants with these same identifiers but differently spelled values, so
        /// pick the class that matches the key format in use.
        /// </summary>
        public const string MEASUREMENT_CYCLE = "Measurement_Cycle";
        public const string ALARM1_UPPER_LIMIT = "Alarm1_Upper_Limit";
        public const string ALARM1_LOWER_LIMIT = "Alarm1_Lower_Limit";
        public const string ALARM2_UPPER_LIMIT = "Alarm2_Upper_Limit";
        public const string ALARM2_LOWER_LIMIT = "Alarm2_Lower_Limit";
        public const string RECORDING_MODE = "Recording_Mode";
        public const string MEASUREMENT_MODE = "Measurement_Mode";
        public const string ALARM_HOLD = "Alarm_Hold";
        public const string SLEEP_SCREEN_DISPLAY = "Sleep_Screen_Display";
        public const string REC_RECOVERY_AT_STARTUP = "REC_Recovery_at_Startup";
        public const string INTEGRATION_RESET = "Integration_Reset";
        public const string FEE_CO2_EQUIVALENT = "Fee_CO2_equivalent";

        public const string CONVERSION_UNIT = "Conversion_Unit";

        /// <summary>
        /// THX21専用
        /// </summary>
        public const string NO_OF_CONNECTED_POWER_SENSORS_MONITORS = "No_of_connected_Power_Sensors_Monitors";
        /// <summary>
        /// THX21専用
        /// </summary>
        public const string UNIT_NO_OFFSET = "Unit_No_Offset";

        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string NO_OF_CHANNELS_USED = "No_of_channels_used";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string APPLICABLE_CIRCUIT = "Applicable_Circuit";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string DEDICATED_CT_TYPE = "Dedicated_CT_Type";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string MEASUREMENT_TARGET_VOLTAGE = "Measurement_Target_Voltage";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string POWER_FACTOR = "Power_Factor";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string FREQUENCY = "Frequency";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string RATED_PRIMARY_SIDE_CURRENT_VALUE = "Rated_Primary_Side_Current_Value";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string LOW_CUT_CURRRNT_RATIO = "Low_Cut_Current_Ratio";
        /// <summary>
        /// CTX21専用
        /// </summary>
        public const string MEASUREMENT_RANGE = "Measurement_Range";

        /// <summary>
        /// Trigger and time keys come after the model-specific groups and have no model note of
        /// their own.
        /// </summary>
        public const string START_TRIGGER = "Start_Trigger";
        public const string END_TRIGGER = "End_Trigger";
        public const string START_TIME = "Start_Time";
        public const string END_TIME = "End_Time";
        public const string ELAPSED_TIME = "Elapsed_Time";
    }
}

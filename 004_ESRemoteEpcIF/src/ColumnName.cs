/*
 * Holds string keys for device values; the ope_ keys name operating state and the set_ keys name
 * measurement settings.
 */
namespace ESRemoteEpcIF {
    public static class ColumnName {
        /// <summary>
        /// Same identifiers as in RemoteItem but different strings, so the two sets of keys are not
        /// interchangeable.
        /// </summary>
        public const string STATUS = "ope_status";
        public const string ERROR_STATUS = "ope_errorStatus";
        public const string ALARM_STATUS = "ope_alarmStatus";
        public const string CHECK_TIME_LAG = "ope_checkTimeLag";
        public const string RECORDED_DATA_COUNT = "ope_recordedDataCount";
        /// <summary>
        /// These setting keys share identifiers with DispItem and SourceItem, whose strings use
        /// another spelling.
        /// </summary>
        public const string MEASUREMENT_CYCLE = "set_measurementCycle";
        public const string ALARM1_UPPER_LIMIT = "set_alarm1UpperLimit";
        public const string ALARM1_LOWER_LIMIT = "set_alarm1LowerLimit";
        public const string ALARM2_UPPER_LIMIT = "set_alarm2UpperLimit";
        public const string ALARM2_LOWER_LIMIT = "set_alarm2LowerLimit";
        public const string MEASUREMENT_MODE = "set_measurementMode";
        public const string RECORDING_MODE = "set_recordingMode";
        public const string SLEEP_SCREEN_DISPLAY = "set_sleepScreenDisplay";
        public const string ALARM_HOLD = "set_alarmHold";
    }
}

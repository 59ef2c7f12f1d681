/*
 * String keys for remote operation: a target key, device identity, status values, a command and an
 * execute key.
 */
namespace ESRemoteEpcIF {
    public static class RemoteItem {
        public const string TARGET = "target";

        /// <summary>
        /// These identity keys equal those in DispItem and SourceItem.
        /// </summary>
        public const string NO = "No";
        public const string DEVICE_NAME = "Device_Name";
        public const string SERIAL_NO = "Serial_No";
        public const string IP_ADDRESS = "IP_Address";

        public const string STATUS = "Status";
        public const string ERROR_STATUS = "Error_Status";
        public const string RECORDED_DATA_COUNT = "Recorded_Data_Count";
        public const string ALARM_STATUS = "Alarm_Status";
        public const string CHECK_TIME_LAG = "Check_Time_Lag";

        public const string COMMAND = "Command";

        public const string EXECUTE = "Execute";
    }
}

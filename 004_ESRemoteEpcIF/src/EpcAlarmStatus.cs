/*
 * Alarm states pinned to 0 and 1 for direct casts.
 */
namespace ESRemoteEpcIF {
    public enum EpcAlarmStatus {
        OFF = 0x00,
        ON = 0x01,
    }

}

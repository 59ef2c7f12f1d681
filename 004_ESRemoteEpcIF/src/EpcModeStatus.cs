/*
 * Mode states numbered 0x00 through 0x0A without gaps; explicit values survive member reordering.
 */
namespace ESRemoteEpcIF {
    public enum EpcModeStatus {
        MONITOR = 0x00,
        REC = 0x01,
        SETTING_KEY = 0x02,
        SETTING_COM = 0x03,
        FTP = 0x04,
        HARD_CHECK = 0x05,
        KM_SETTINGS = 0x06,
        ERROR = 0x07,
        ERROR_SD = 0x08,
        NONE = 0x09,
        TEST = 0x0A,
    }
}

/*
 * Three mode types with explicit values 0x00, 0x01 and 0x02.
 */
namespace ESRemoteEpcIF {
    public enum EpcModeType {
        NORMAL = 0x00,
        SETTING_CHANGE = 0x01,
        FTP = 0x02,
    }
}

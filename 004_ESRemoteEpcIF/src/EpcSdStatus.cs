/*
 * Two SD states, NONE as 0x00 and IN as 0x01.
 */
namespace ESRemoteEpcIF {
    public enum EpcSdStatus {
        NONE = 0x00,
        IN = 0x01,
    }
}

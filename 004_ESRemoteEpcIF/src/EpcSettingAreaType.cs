/*
 * Setting area kinds: User is 0x00 and System is 0x80.
 */
namespace ESRemoteEpcIF {
    public enum EpcSettingAreaType {
        User = 0x00,
        System = 0x80,
    }
}

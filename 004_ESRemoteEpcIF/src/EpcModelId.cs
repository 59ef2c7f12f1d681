/*
 * Model identifiers with explicit consecutive values 0x60 through 0x63, one per model.
 */
namespace ESRemoteEpcIF {
    public enum EpcModelId {
        THX21 = 0x60,
        DPX21 = 0x61,
        KMX21 = 0x62,
        CTX21 = 0x63,
    }
}

/*
 * Holds a single string constant, "--", under the name TEST.
 */
namespace ESRemoteEpcIF {
    public static class EpcIPString {
        public const string TEST = "--";
    }
}

namespace StationLauncher
{
    /// <summary>
    /// WIP情報
    /// </summary>
    static class WipInfo
    {
        /// <summary>
        /// WIPのバージョン
        /// </summary>
        internal enum wipVer
        {
            /// <summary>
            /// WIP250
            /// </summary>
            wip250 = 0,
            /// <summary>
            /// WIP201
            /// </summary>
            wip201Older,

        }

        /// <summary>
        /// WIP情報
        /// </summary>
        internal static wipVer WipVersion = wipVer.wip201Older;
    }
}

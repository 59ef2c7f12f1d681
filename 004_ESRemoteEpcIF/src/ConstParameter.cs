namespace ESRemoteEpcIF {
    /// <summary>
    /// パラメータ群
    /// </summary>
    public static class ConstParameter {
        /// <summary>
        /// 時差判定値[ms]
        /// </summary>
        public const int TIME_GAP = 2000;
    }
}

namespace ESRemoteEpcIF {
    /// <summary>
    /// Values are declared without explicit numbers, so reordering or inserting members changes the
    /// value of every member after it.
    /// </summary>
    public enum Command {
        /// <summary>
        /// なにもしない
        /// </summary>
        NONE,

        /// <summary>
        /// 記録開始
        /// </summary> 
        START_RECORDING,

        /// <summary>
        /// 記録停止
        /// </summary>
        STOP_RECORDING,

        /// <summary>
        /// SDカードへコピー
        /// </summary>
        WRITE_TO_SD_CARD,

        /// <summary>
        /// アラーム消去
        /// </summary>
        CLEAR_ALARM,

        /// <summary>
        /// エラー解除
        /// </summary>
        CLEAR_ERROR,

        /// <summary>
        /// 時刻補正
        /// </summary>
        TIME_ADJUSTMENT,

        /// <summary>
        /// リスタート
        /// </summary>    
        RESTART,

        /// <summary>
        /// 計測設定更新
        /// </summary>
        CHANGE_KMX_MODE,

        /// <summary>
        /// ファームウェア更新
        /// </summary>
        UPDATE,

        /// <summary>
        /// 計測条件読み込み
        /// </summary>
        READ_SETTINGS,

        /// <summary>
        /// 計測条件書き込み
        /// </summary>
        WRITE_SETTINGS,
    }
}

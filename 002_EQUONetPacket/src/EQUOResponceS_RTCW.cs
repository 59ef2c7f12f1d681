namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(S-RTCW(0x1014)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceS_RTCW
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x1014;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_RTCW";

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceS_RTCW(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
        }
    }
}

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(C-STOPREC(0x6001)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceC_STOPREC
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x6001;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "C_STOPREC";

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceC_STOPREC(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
        }
    }
}

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(C-CLRERR(0x6013)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceC_CLRERR
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x6013;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "C_CLRERR";

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceC_CLRERR(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
        }
    }
}

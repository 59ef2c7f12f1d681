namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(C-CLRERR(0x6013)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandC_CLRERR
        : EQUOCommand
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
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandC_CLRERR()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

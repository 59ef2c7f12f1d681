namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(C-STARTREC(0x6000)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandC_STARTREC
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x6000;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "C_STARTREC";

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandC_STARTREC()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

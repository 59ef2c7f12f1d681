namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(C-CLRALM(0x6012)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandC_CLRALM
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x6012;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "C_CLRALM";

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandC_CLRALM()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

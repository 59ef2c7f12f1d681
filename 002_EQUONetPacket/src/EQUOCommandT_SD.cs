namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(T-SD(0x8114)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandT_SD
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8114;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "T_SD";

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandT_SD()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

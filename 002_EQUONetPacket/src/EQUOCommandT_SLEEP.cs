namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(T-SLEEP(0x8116)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandT_SLEEP
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8116;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "T_SLEEP";

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandT_SLEEP()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

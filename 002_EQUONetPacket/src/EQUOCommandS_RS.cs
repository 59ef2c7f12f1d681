namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(S-RS(0x1000)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandS_RS
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x1000;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_RS";

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandS_RS()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

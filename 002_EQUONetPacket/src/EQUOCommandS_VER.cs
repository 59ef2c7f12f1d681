namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(S-VER(0x8004)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandS_VER
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8004;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_VER";

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandS_VER()
            : base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

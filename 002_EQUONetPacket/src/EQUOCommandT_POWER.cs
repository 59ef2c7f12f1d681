namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンド(T-POWER(0x8115)コマンド)送信パケットクラス
	/// </summary>
	public class EQUOCommandT_POWER
		: EQUOCommand
	{
		/// <summary>
		/// コマンドコード
		/// </summary>
		public const ushort COMMAND_CODE = 0x8115;
		/// <summary>
		/// コマンド名
		/// </summary>
		public const string COMMAND_NAME = "T_POWER";

		/// <summary>
		/// EQUOコマンドを生成する
		/// </summary>
		public EQUOCommandT_POWER()
			: base(COMMAND_CODE, COMMAND_NAME)
		{
		}
	}
}

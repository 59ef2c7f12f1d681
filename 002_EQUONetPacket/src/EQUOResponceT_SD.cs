namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンド応答(T-SD(0x8114)コマンド応答)送信パケットクラス
	/// </summary>
	public class EQUOResponceT_SD
		: EQUOResponce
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
		/// EQUOコマンドレスポンスを生成する
		/// </summary>
		/// <param name="grammerCheckCode">操作ルールチェックコード</param>
		/// <param name="responceCode">EQUOコマンド実行結果</param>
		public EQUOResponceT_SD(byte grammerCheckCode, byte responceCode)
			: base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
		{
		}
	}
}

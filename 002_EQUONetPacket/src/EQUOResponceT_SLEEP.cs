namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンド応答(T-SLEEP(0x8116)コマンド応答)送信パケットクラス
	/// </summary>
	public class EQUOResponceT_SLEEP
		: EQUOResponce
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
		/// EQUOコマンドレスポンスを生成する
		/// </summary>
		/// <param name="grammerCheckCode">操作ルールチェックコード</param>
		/// <param name="responceCode">EQUOコマンド実行結果</param>
		public EQUOResponceT_SLEEP(byte grammerCheckCode, byte responceCode)
			: base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
		{
		}
	}
}

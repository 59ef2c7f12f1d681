namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンド応答(T-DISP(0x8110)コマンド応答)送信パケットクラス
	/// </summary>
	public class EQUOResponceT_DISP
		: EQUOResponce
	{
		/// <summary>
		/// コマンドコード
		/// </summary>
		public const ushort COMMAND_CODE = 0x8110;
		/// <summary>
		/// コマンド名
		/// </summary>
		public const string COMMAND_NAME = "T_DISP";

		/// <summary>
		/// EQUOコマンドレスポンスを生成する
		/// </summary>
		/// <param name="grammerCheckCode">操作ルールチェックコード</param>
		/// <param name="responceCode">EQUOコマンド実行結果</param>
		public EQUOResponceT_DISP(byte grammerCheckCode, byte responceCode)
			: base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
		{
		}
	}
}

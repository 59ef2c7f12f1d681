namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンド応答(C-CLRALM(0x6012)コマンド応答)送信パケットクラス
	/// </summary>
	public class EQUOResponceC_CLRALM
		: EQUOResponce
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
		/// EQUOコマンドレスポンスを生成する
		/// </summary>
		/// <param name="grammerCheckCode">操作ルールチェックコード</param>
		/// <param name="responceCode">EQUOコマンド実行結果</param>
		public EQUOResponceC_CLRALM(byte grammerCheckCode, byte responceCode)
			: base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
		{
		}
	}
}

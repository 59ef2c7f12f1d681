namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンドレスポンスパーサクラス(文法エラーレスポンス用パーサ)
	/// </summary>
	class EQUORespocneParserGrammerError
		: EQUOResponceParser
	{
		/// <summary>
		/// データ部文字列からEQUOレスポンスオブジェクトを生成する処理を継承先で実装する
		/// </summary>
		/// <param name="data">データ部文字列</param>
		/// <param name="grammerCheckCode">操作ルールチェックコード</param>
		/// <param name="responceCode">EQUOコマンド実行結果</param>
		/// <returns>EQUOレスポンスオブジェクト</returns>
		public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
		{
			// A grammar-error reply is reduced to its two codes; the data part is never read.
			return new EQUOResponceGrammerError(grammerCheckCode, responceCode);
		}
	}
}

/*
 * Turns a received 0x1010 reply into an EQUOResponceS_R, taking four bytes from offset 14 of a
 * 19-byte block.
 */
using System;

namespace EQUO.Net.Packet
{
	/// <summary>
	/// EQUOコマンドレスポンスパーサクラス(S_R(0x1010)コマンドパーサ)
	/// </summary>
	class EQUOResponceParserS_R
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
            // When either code is non-zero and the length is not 19, the reply carries no data and
            // gets the short constructor with zero-filled data. A 19-byte error reply falls
            // through and is parsed as usual. A clean reply of the wrong length throws a
            // FormatException.
            if ((grammerCheckCode != 0) ||
                (responceCode != 0))
            {
                //文法エラーorコマンド実行エラー時はデータ部の長さチェックしない
                if (data.Length != 19) return new EQUOResponceS_R(grammerCheckCode, responceCode);
            }
            else
            {
                //通常時はデータ部の長さチェック
                if (data.Length != 19) throw new FormatException("data length is wrong.");
            }

            byte[] responceData = new byte[4];
            // Bytes 14 to 17 are copied. Bytes 0 to 13 and byte 18 are not read here.
            Buffer.BlockCopy(data, 14, responceData, 0, 4);

			return new EQUOResponceS_R(grammerCheckCode, responceCode, responceData);
		}
	}
}

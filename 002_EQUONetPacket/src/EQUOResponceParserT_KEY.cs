/*
 * Turns a received 0x8012 reply into an EQUOResponceT_KEY holding one status byte from offset 14
 * of a 16-byte block.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンドレスポンスパーサクラス(T_KEY(0x8012)コマンドパーサ)
    /// </summary>
    class EQUOResponceParserT_KEY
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
            if ((grammerCheckCode != 0) ||
                (responceCode != 0))
            {
                //文法エラーorコマンド実行エラー時はデータ部の長さチェックしない
                if (data.Length != 16) return new EQUOResponceT_KEY(grammerCheckCode, responceCode);
            }
            else
            {
                //通常時はデータ部の長さチェック
                if (data.Length != 16) throw new FormatException("data length is wrong.");
            }

            // Only byte 14 is read. Bytes 0 to 13 and byte 15 are not used here.
            byte responceStatus = data[14];

            return new EQUOResponceT_KEY(grammerCheckCode, responceCode, responceStatus);
        }
    }
}

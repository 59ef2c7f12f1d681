/*
 * Turns a received 0x1002 reply into an EQUOResponceS_RTCR holding a DateTime built from six bytes
 * at offset 14 of a 21-byte block.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンドレスポンスパーサクラス(S_RTCR(0x1002)コマンドパーサ)
    /// </summary>
    class EQUOResponceParserS_RTCR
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
                if (data.Length != 21) return new EQUOResponceS_RTCR(grammerCheckCode, responceCode);
            }
            else
            {
                //通常時はデータ部の長さチェック
                if (data.Length != 21) throw new FormatException("data length is wrong.");
            }

            // The first byte is a year offset from 2000, so 24 gives 2024. This mirrors how
            // EQUOCommandS_RTCW encodes the year.
            int year = data[14] + 2000;
            int month = data[15];
            int day = data[16];
            int hour = data[17];
            int minute = data[18];
            int second = data[19];

            // Out-of-range parts, such as month 0 or day 32, make the DateTime constructor throw
            // ArgumentOutOfRangeException.
            DateTime time = new DateTime(year, month, day, hour, minute, second);

            return new EQUOResponceS_RTCR(grammerCheckCode, responceCode, time);
        }
    }
}

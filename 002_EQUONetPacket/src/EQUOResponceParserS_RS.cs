/*
 * Turns a received 0x1000 reply into an EQUOResponceS_RS by reading big-endian fields from offset
 * 14 of a 22-byte block.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンドレスポンスパーサクラス(S_RS(0x1000)コマンドパーサ)
    /// </summary>
    class EQUOResponceParserS_RS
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
                if (data.Length != 22 ) return new EQUOResponceS_RS(grammerCheckCode, responceCode);
            }
            else
            {
                //通常時はデータ部の長さチェック
                if (data.Length != 22) throw new FormatException("data length is wrong.");
            }

            // Each two-byte value is read high byte first. For example, 0x01 0x2C gives 300. Byte
            // 21 is not read.
            ushort errorCode = (ushort)((data[14] << 8) + data[15]);
            byte status = data[16];
            ushort responceDataCount = (ushort)((data[17] << 8) + data[18]);
            byte SDExists = data[19];
            byte alarmState = data[20];
             
            return new EQUOResponceS_RS(grammerCheckCode, responceCode, errorCode, status, responceDataCount, SDExists, alarmState);
        }
    }
}

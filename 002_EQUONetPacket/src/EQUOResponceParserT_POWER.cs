/*
 * Turns a received 0x8115 reply into an EQUOResponceT_POWER holding a one-byte type and a two-byte
 * voltage from an 18-byte block.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンドレスポンスパーサクラス(T_POWER(0x8115)コマンドパーサ)
    /// </summary>
    class EQUOResponceParserT_POWER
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
                if (data.Length != 18) return new EQUOResponceT_POWER(grammerCheckCode, responceCode);
            }
            else
            {
                //通常時はデータ部の長さチェック
                if (data.Length != 18) throw new FormatException("data length is wrong.");
            }

            byte powerType = data[14];
            // Bytes 15 and 16 form the voltage high byte first. For example, 0x04 0xB0 gives 1200,
            // which is 12.00 V at the 10 mV unit stated on the response class.
            ushort batteryVoltage = (ushort)((data[15] << 8) + data[16]);

            return new EQUOResponceT_POWER(grammerCheckCode, responceCode, powerType, batteryVoltage);
        }
    }
}

/*
 * Turns a received 0x8004 reply into an EQUOResponceS_VER from a 27-byte block: four single-byte
 * fields at offsets 14 to 17, then an eight-byte ASCII serial number.
 */
using System;
using System.Text;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンドレスポンスパーサクラス(S_VER(0x8004)コマンドパーサ)
    /// </summary>
    class EQUOResponceParserS_VER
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
            // A non-zero code with a length other than 27 gives the short-form response. A 27-byte
            // reply is always parsed, and a clean reply of the wrong length throws
            // FormatException.
            if ((grammerCheckCode != 0) ||
                (responceCode != 0))
            {
                //文法エラーorコマンド実行エラー時はデータ部の長さチェックしない
                if (data.Length != 27) return new EQUOResponceS_VER(grammerCheckCode, responceCode);
            }
            else
            {
                //通常時はデータ部の長さチェック
                if (data.Length != 27) throw new FormatException("data length is wrong.");
            }

            // MODEL ID  : 機種IDを示す定義値(機種毎固定値．00H～FFH)
            byte modelId = data[14];
            // MAJOR VERSION  : バージョン．ﾏｲﾅｰﾊﾞｰｼﾞｮﾝｱｯﾌﾟ時に繰り上がり
            byte majorVersion = data[15];
            // MINOR VERSION  : バージョン．ﾒｼﾞｬｰﾊﾞｰｼﾞｮﾝｱｯﾌﾟ時に繰り上がり
            byte minorVersion = data[16];
            // RELEASE No. : ﾘﾘｰｽ番号
            byte releaseNo = data[17];

            byte[] serialData = new byte[8];
            // Bytes 18 to 25 hold the serial number. Zero padding at its end is trimmed, so "AB"
            // followed by six 0x00 bytes becomes "AB". Byte 26 is not read.
            Buffer.BlockCopy(data, 18, serialData, 0, 8);

            // SERIAL NO : 装置のシリアル番号
            string serialNo = Encoding.ASCII.GetString(serialData).TrimEnd('\0');

            return new EQUOResponceS_VER(grammerCheckCode, responceCode, modelId, majorVersion, minorVersion, releaseNo, serialNo);
        }
    }
}

/*
 * Builds EQUOResponceN_REQ from a 48-byte status packet. When either status byte is nonzero and
 * the length is not 48, it builds the response from the two status bytes alone. A full packet has
 * 0x01 at offset 14, four one-byte fields at 15 to 18, five big-endian 32-bit counts at 19 to 38,
 * 0xFF at 39 and 40, six date bytes at 41 to 46, and the checksum at 47.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceN_REQを解析するクラスです。
    /// </summary>
    class EQUOResponceParserN_REQ : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            // 異常ケース
            if ((grammerCheckCode != 0) || (responceCode != 0))
            {
                // 「0」は正常
                if (data.Length != 48)
                {
                    // An error response of any other length returns here without its data fields,
                    // while a 48-byte error response is still parsed in full below.
                    EQUOResponceN_REQ responce1 = new EQUOResponceN_REQ(grammerCheckCode, responceCode);
                    return responce1;
                }
            }

            // 長さ
            if (data.Length != 48)
            {
                throw new FormatException("data length is wrong.");
            }

            // 固定フラグのチェック
            bool isSuccess = true;
            if (data[14] != 0x01)
            {
                isSuccess = false;
            }
            if (data[39] != 0xFF)
            {
                isSuccess = false;
            }
            if (data[40] != 0xFF)
            {
                isSuccess = false;
            }
            if (isSuccess == false)
            {
                // A wrong marker throws ArgumentException, unlike the FormatException used for a
                // wrong length.
                throw new ArgumentException("data format error.");
            }

            // データ格納状況
            byte flag = data[15];

            // メディア状態
            byte mediaState = data[16];

            // 現在動作モード
            byte operation = data[17];

            // SDカード状態
            byte sdState = data[18];

            // 残容量(録音可能時間[サンプリング速度 8, 16KHz 44.1KHz])
            int availableCapacitySample8k = (data[19] << 24) + (data[20] << 16) + (data[21] << 8) + data[22];
            // Each count is read big-endian, so the bytes 00 00 01 00 give 256; a first byte of
            // 0x80 or more gives a negative int.
            int availableCapacitySample16k = (data[23] << 24) + (data[24] << 16) + (data[25] << 8) + data[26];
            int availableCapacitySample44k = (data[27] << 24) + (data[28] << 16) + (data[29] << 8) + data[30];

            // SDFREE(SD空き容量)
            int sdFree = (data[31] << 24) + (data[32] << 16) + (data[33] << 8) + data[34];

            // SDTotal(SDカード総容量)
            int sdTotal = (data[35] << 24) + (data[36] << 16) + (data[37] << 8) + data[38];

            // 日時
            DateTime date;
            // Six zero bytes mean no date is set and map to DateTime.MinValue; otherwise the year
            // byte is added to 2000, and an invalid field throws ArgumentOutOfRangeException.
            if((data[41] == 0) && (data[42] == 0) && (data[43] == 0) && (data[44] == 0) && (data[45] == 0) && (data[46] == 0))
            {
                // 未設定
                date = DateTime.MinValue;
            }
            else
            {
                date = new DateTime(data[41] + 2000, data[42], data[43], data[44], data[45], data[46]);
            }

            // 生成
            EQUOResponceN_REQ responce = new EQUOResponceN_REQ(grammerCheckCode, responceCode, flag, mediaState, operation, sdState, availableCapacitySample8k, availableCapacitySample16k, availableCapacitySample44k, sdFree, sdTotal, date);
            return responce;
        }
    }
}

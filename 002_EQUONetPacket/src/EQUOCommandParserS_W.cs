/*
 * Builds EQUOCommandS_W from a 20-byte packet: device at offset 13, address at 14, four data bytes
 * at 15 to 18 and the checksum at 19.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_Wを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_W : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            // 長さ
            if (data.Length != 20)
            {
                throw new FormatException("data length is wrong.");
            }

            // デバイス
            byte device = data[13];

            // アドレス
            byte address = data[14];

            // データ
            byte[] writeData = new byte[4];
            // The four bytes go into a newly allocated array, so writeData does not alias the
            // input buffer.
            Buffer.BlockCopy(data, 15, writeData, 0, 4);

            // 生成
            EQUOCommandS_W command = new EQUOCommandS_W(device, address, writeData);
            return command;
        }
    }
}

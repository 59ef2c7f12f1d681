/*
 * Builds EQUOCommandS_R from a 16-byte packet whose two argument bytes, device at offset 13 and
 * address at offset 14, sit between the fixed header and the checksum.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_Rを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_R : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            // 長さ
            if (data.Length != 16)
            {
                // Any other length is rejected.
                throw new FormatException("data length is wrong.");
            }

            // デバイス
            byte device = data[13];

            // アドレス
            byte address = data[14];

            // 生成
            EQUOCommandS_R command = new EQUOCommandS_R(device, address);
            return command;
        }
    }
}

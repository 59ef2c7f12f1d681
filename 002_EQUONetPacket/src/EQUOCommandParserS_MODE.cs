/*
 * Builds EQUOCommandS_MODE from a packet of exactly 15 bytes: the single argument byte at offset
 * 13 is the mode and offset 14 holds the checksum.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_MODEを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_MODE : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            // 長さ
            if (data.Length != 15)
            {
                // Shorter and longer packets are both rejected.
                throw new FormatException("data length is wrong.");
            }

            // モード
            byte mode = data[13];

            // 生成
            EQUOCommandS_MODE command = new EQUOCommandS_MODE(mode);
            return command;
        }
    }
}

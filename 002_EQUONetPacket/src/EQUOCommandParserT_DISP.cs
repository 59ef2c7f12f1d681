/*
 * Builds EQUOCommandT_DISP from a packet of exactly 15 bytes and takes the pattern number
 * unchanged from the argument byte at offset 13; other lengths throw FormatException.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_DISPを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_DISP : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            // 長さ
            if (data.Length != 15)
            {
                throw new FormatException("data length is wrong.");
            }

            // パターンNo
            byte patternNo = data[13];

            // 生成
            EQUOCommandT_DISP command = new EQUOCommandT_DISP(patternNo);
            return command;
        }
    }
}

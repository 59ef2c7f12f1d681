/*
 * Builds EQUOCommandT_ALARM from a 15-byte packet whose one argument byte at offset 13 is the
 * buzzer flag. Any nonzero byte reads as on, so 0x02 parses to true but serializes back as 0x01.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_ALARMを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_ALARM : EQUOCommandParser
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

            // ブザー
            bool isOn = (data[13] != 0) ? true : false;

            // 生成
            EQUOCommandT_ALARM command = new EQUOCommandT_ALARM(isOn);
            return command;
        }
    }
}

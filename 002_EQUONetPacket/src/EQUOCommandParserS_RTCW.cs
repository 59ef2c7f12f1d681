/*
 * Builds EQUOCommandS_RTCW from a 20-byte packet whose six argument bytes at offsets 13 to 18 are
 * the year offset, month, day, hour, minute and second.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_RTCWを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_RTCW : EQUOCommandParser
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

            // 日時
            int year = data[13] + 2000;
            int month = data[14];
            int day = data[15];
            int hour = data[16];
            int minute = data[17];
            int second = data[18];
            // The year is the byte plus 2000, so 2000 to 2255; an impossible field such as month 0
            // makes DateTime throw ArgumentOutOfRangeException, not FormatException.
            DateTime date = new DateTime(year, month, day, hour, minute, second);

            // 生成
            EQUOCommandS_RTCW command = new EQUOCommandS_RTCW(date);
            return command;
        }
    }
}

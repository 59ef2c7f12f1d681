/*
 * Maps code 0x1013 to a new EQUOCommandS_RTCR without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_RTCRを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_RTCR : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandS_RTCR command = new EQUOCommandS_RTCR();
            return command;
        }
    }
}

/*
 * Maps code 0x8114 to a new EQUOCommandT_SD without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_SDを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_SD : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandT_SD command = new EQUOCommandT_SD();
            return command;
        }
    }
}

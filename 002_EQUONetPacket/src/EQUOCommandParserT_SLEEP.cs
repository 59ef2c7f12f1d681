/*
 * Maps code 0x8116 to a new EQUOCommandT_SLEEP without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_SLEEPを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_SLEEP : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandT_SLEEP command = new EQUOCommandT_SLEEP();
            return command;
        }
    }
}

/*
 * Maps code 0x6010 to a new EQUOCommandC_RESET without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_RESETを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_RESET : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_RESET command = new EQUOCommandC_RESET();
            return command;
        }
    }
}

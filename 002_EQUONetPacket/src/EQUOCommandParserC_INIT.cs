/*
 * Maps code 0x6011 to a new EQUOCommandC_INIT without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_INITを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_INIT : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_INIT command = new EQUOCommandC_INIT();
            return command;
        }
    }
}

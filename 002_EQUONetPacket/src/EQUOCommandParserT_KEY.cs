/*
 * Maps code 0x8111 to a new EQUOCommandT_KEY without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_KEYを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_KEY : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandT_KEY command = new EQUOCommandT_KEY();
            return command;
        }
    }
}

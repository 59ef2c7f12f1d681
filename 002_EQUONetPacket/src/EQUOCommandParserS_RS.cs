/*
 * Maps code 0x1000 to a new EQUOCommandS_RS; the bytes are never read, so extra trailing bytes are
 * accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_RSを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_RS : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandS_RS command = new EQUOCommandS_RS();
            return command;
        }
    }
}

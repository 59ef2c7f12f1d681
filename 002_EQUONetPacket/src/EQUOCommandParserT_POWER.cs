/*
 * Maps code 0x8115 to a new EQUOCommandT_POWER; the bytes are never read, so extra trailing bytes
 * are accepted too.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_POWERを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_POWER : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandT_POWER command = new EQUOCommandT_POWER();
            return command;
        }
    }
}

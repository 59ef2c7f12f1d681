/*
 * Maps code 0x8004 to a new EQUOCommandS_VER; the bytes are never read, so extra trailing bytes
 * are accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandS_VERを解析するクラスです。
    /// </summary>
    class EQUOCommandParserS_VER : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandS_VER command = new EQUOCommandS_VER();
            return command;
        }
    }
}

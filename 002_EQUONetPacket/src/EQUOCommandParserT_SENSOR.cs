/*
 * Maps code 0x8113 to a new EQUOCommandT_SENSOR; the bytes are never read, so extra trailing bytes
 * are accepted too.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandT_SENSORを解析するクラスです。
    /// </summary>
    class EQUOCommandParserT_SENSOR : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandT_SENSOR command = new EQUOCommandT_SENSOR();
            return command;
        }
    }
}

/*
 * Maps code 0x6020 to a new EQUOCommandC_UPDATE; the bytes are never read, so extra trailing bytes
 * are accepted too.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_UPDATEを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_UPDATE : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_UPDATE command = new EQUOCommandC_UPDATE();
            return command;
        }
    }
}

/*
 * Maps code 0x6002 to a new EQUOCommandC_OUTREC; the bytes are never read, so extra trailing bytes
 * are accepted too.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_OUTRECを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_OUTREC : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_OUTREC command = new EQUOCommandC_OUTREC();
            return command;
        }
    }
}

/*
 * Maps code 0x6000 to a new EQUOCommandC_STARTREC; the bytes are never read, so extra trailing
 * bytes are accepted too.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_STARTRECを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_STARTREC : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_STARTREC command = new EQUOCommandC_STARTREC();
            return command;
        }
    }
}

/*
 * Maps code 0x6001 to a new EQUOCommandC_STOPREC without reading data, so any length that passes
 * the base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_STOPRECを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_STOPREC : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_STOPREC command = new EQUOCommandC_STOPREC();
            return command;
        }
    }
}

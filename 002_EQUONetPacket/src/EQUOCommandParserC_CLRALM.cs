/*
 * Maps code 0x6012 to a new EQUOCommandC_CLRALM without reading data, so any length that passes
 * the base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_CLRALMを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_CLRALM : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_CLRALM command = new EQUOCommandC_CLRALM();
            return command;
        }
    }
}

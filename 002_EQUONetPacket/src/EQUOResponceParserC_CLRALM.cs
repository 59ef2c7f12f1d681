/*
 * Maps code 0x6012 to a new EQUOResponceC_CLRALM that holds the two status bytes passed from
 * Parse; the array is not read, so extra bytes are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_CLRALMを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_CLRALM : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_CLRALM responce = new EQUOResponceC_CLRALM(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

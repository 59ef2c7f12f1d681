/*
 * Maps code 0x6001 to a new EQUOResponceC_STOPREC that holds the two status bytes from Parse; the
 * array is not read, so extra bytes are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_STOPRECを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_STOPREC : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_STOPREC responce = new EQUOResponceC_STOPREC(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

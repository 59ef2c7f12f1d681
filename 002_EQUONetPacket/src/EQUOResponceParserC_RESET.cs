/*
 * Maps code 0x6010 to a new EQUOResponceC_RESET that holds the two status bytes from Parse; the
 * array is not read, so extra bytes are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_RESETを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_RESET : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_RESET responce = new EQUOResponceC_RESET(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

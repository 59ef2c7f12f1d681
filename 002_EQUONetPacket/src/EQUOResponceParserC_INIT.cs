/*
 * Maps code 0x6011 to a new EQUOResponceC_INIT that holds the two status bytes from Parse; the
 * array is not read, so extra bytes are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_INITを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_INIT : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_INIT responce = new EQUOResponceC_INIT(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

/*
 * Maps code 0x6002 to a new EQUOResponceC_OUTREC built only from the grammar check and result
 * codes; bytes after offset 13 are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_OUTRECを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_OUTREC : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_OUTREC responce = new EQUOResponceC_OUTREC(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

/*
 * Maps code 0x6000 to a new EQUOResponceC_STARTREC built only from the grammar check and result
 * codes; bytes after offset 13 are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_STARTRECを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_STARTREC : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_STARTREC responce = new EQUOResponceC_STARTREC(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

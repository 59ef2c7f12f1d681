/*
 * Maps code 0x6013 to a new EQUOResponceC_CLRERR built only from the grammar check and result
 * codes; bytes after offset 13 are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_CLRERRを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_CLRERR : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_CLRERR responce = new EQUOResponceC_CLRERR(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

/*
 * Maps code 0x6020 to a new EQUOResponceC_UPDATE built only from the grammar check and result
 * codes; bytes after offset 13 are ignored.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceC_UPDATEを解析するクラスです。
    /// </summary>
    class EQUOResponceParserC_UPDATE : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceC_UPDATE responce = new EQUOResponceC_UPDATE(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

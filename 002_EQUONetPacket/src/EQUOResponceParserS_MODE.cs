/*
 * Maps code 0x1020 to a new EQUOResponceS_MODE built from the two status bytes alone; no byte
 * after offset 13 is read.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceS_MODEを解析するクラスです。
    /// </summary>
    class EQUOResponceParserS_MODE : EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode)
        {
            EQUOResponceS_MODE responce = new EQUOResponceS_MODE(grammerCheckCode, responceCode);
            return responce;
        }
    }
}

/*
 * Maps code 0x6013 to a new EQUOCommandC_CLRERR; the bytes are never read, so extra trailing bytes
 * are accepted too.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandC_CLRERRを解析するクラスです。
    /// </summary>
    class EQUOCommandParserC_CLRERR : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandC_CLRERR command = new EQUOCommandC_CLRERR();
            return command;
        }
    }
}

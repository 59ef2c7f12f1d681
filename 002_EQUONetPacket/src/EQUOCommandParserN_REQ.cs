/*
 * Maps code 0x5100 to a new EQUOCommandN_REQ without reading data, so any length that passes the
 * base checks is accepted.
 */
namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandN_REQを解析するクラスです。
    /// </summary>
    class EQUOCommandParserN_REQ : EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // メソッド

        public override EQUOCommand ParseImpl(byte[] data)
        {
            EQUOCommandN_REQ command = new EQUOCommandN_REQ();
            return command;
        }
    }
}

/*
 * Defines the command with code 0x6001; it has no arguments, so it serializes to a 14-byte packet
 * that EQUOCommandParser maps back to this class.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// 録音停止 を表すコマンドです。
    /// </summary>
    public class EQUOCommandC_STOPREC : EQUOCommand
    {
        // EQUOCommandC_STOPREC のコマンドコードです。
        public const UInt16 COMMAND_CODE = 0x6001;

        // EQUOCommandC_STOPREC のコマンド名です。
        public const String COMMAND_NAME = "C_STOPREC";

        public EQUOCommandC_STOPREC() : 
            base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

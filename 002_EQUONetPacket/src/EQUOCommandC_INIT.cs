/*
 * Defines the command with code 0x6011; it has no arguments, so it serializes to the 14-byte
 * minimum packet that EQUOCommandParser accepts.
 */
using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// 設定初期化 を表すコマンドです。
    /// </summary>
    public class EQUOCommandC_INIT : EQUOCommand
    {
        // EQUOCommandC_INIT のコマンドコードです。
        public const UInt16 COMMAND_CODE = 0x6011;

        // EQUOCommandC_INIT のコマンド名です。
        public const String COMMAND_NAME = "C_INIT";

        public EQUOCommandC_INIT() : 
            base(COMMAND_CODE, COMMAND_NAME)
        {
        }
    }
}

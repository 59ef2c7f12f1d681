using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// 設定初期化 の応答を表すクラスです。
    /// </summary>
    public class EQUOResponceC_INIT : EQUOResponce
    {
        // EQUOResponceC_INIT のコマンドコードです。
        public const UInt16 COMMAND_CODE = 0x6011;

        // EQUOResponceC_INIT のコマンド名です。
        public const String COMMAND_NAME = "C_INIT";

        // 初期化します。
        public EQUOResponceC_INIT(byte grammerCheckCode, byte responceCode) :
            base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
        }
    }
}

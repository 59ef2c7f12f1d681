using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// 書き込み の応答を表すクラスです。
    /// </summary>
    public class EQUOResponceS_W : EQUOResponce
    {
        // EQUOResponceS_W のコマンドコードです。
        public const UInt16 COMMAND_CODE = 0x1011;

        // EQUOResponceS_W のコマンド名です。
        public const String COMMAND_NAME = "S_W";

        // 初期化します。
        public EQUOResponceS_W(byte grammerCheckCode, byte responceCode) :
            base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
        }
    }
}

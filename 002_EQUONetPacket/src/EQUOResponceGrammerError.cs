using System;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// Packetの構文エラーを表すResponceです。
    ///
    /// 構文エラーの場合、コマンドコードがなくなるため、違うクラスが必要です。
    ///
    /// 要求先では不要ですが、レスポンス解析のため、ライブラリ内に配置しています。
    /// </summary>
    public class EQUOResponceGrammerError : EQUOResponce
    {
        // EQUOResponceGrammerError のコマンドコードです。
        public const UInt16 COMMAND_CODE = 0x0;

        // EQUOResponceGrammerError のコマンド名です。
        public const String COMMAND_NAME = "GrammerError";

        // 初期化します。
        public EQUOResponceGrammerError(byte grammerCheckCode, byte responceCode) :
            base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
        }
    }
}

/**
 * @file EQUOResponceC_RESET.cs
 * @brief EQUOResponceC_RESETクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * リセット
	 * @class EQUOResponceC_RESET
	 * @if LANG_JPN
	 * リセットに対するレスポンスパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOResponceC_RESET : EQUOResponce {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * リセットの命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x6010;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * リセットの命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "C_RESET";

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceC_RESET( byte grammerCheckCode, byte responceCode ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
		}
	}
}

/**
 * @file EQUOCommandC_RESET.cs
 * @brief EQUOCommandC_RESETクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * リセット
	 * @class EQUOCommandC_RESET
	 * @if LANG_JPN
	 * リセットに対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandC_RESET : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * リセットに対する命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x6010;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * リセットに対する命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "C_RESET";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandC_RESET() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

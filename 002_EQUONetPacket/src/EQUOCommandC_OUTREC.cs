/**
 * @file EQUOCommandC_OUTREC.cs
 * @brief EQUOCommandC_OUTRECクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * 記録書出力
	 * @class EQUOCommandC_OUTREC
	 * @if LANG_JPN
	 * 記録書出力に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandC_OUTREC : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * 記録書出力の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x6002;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * 記録書出力の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "C_OUTREC";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandC_OUTREC() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

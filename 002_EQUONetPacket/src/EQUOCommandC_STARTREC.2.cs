/**
 * @file EQUOCommandC_STARTREC.cs
 * @brief EQUOCommandC_STARTRECクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * 測定開始コマンド
	 * @class EQUOCommandC_STARTREC
	 * @if LANG_JPN
	 * 測定開始に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandC_STARTREC : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * 測定開始の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x6000;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * 測定開始の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "C_STARTREC";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandC_STARTREC() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

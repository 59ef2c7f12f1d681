/**
 * @file EQUOCommandT_KEY.cs
 * @brief EQUOCommandT_KEYクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * キースイッチ状態取得
	 * @class EQUOCommandT_KEY
	 * @if LANG_JPN
	 * キースイッチ状態取得に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandT_KEY : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * キースイッチ状態取得の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x8111;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * キースイッチ状態取得の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "T_KEY";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandT_KEY() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

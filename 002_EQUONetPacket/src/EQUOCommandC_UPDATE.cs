/**
 * @file EQUOCommandC_UPDATE.cs
 * @brief EQUOCommandC_UPDATEクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * リアルタイム抽出処理
	 * @class EQUOCommandC_UPDATE
	 * @if LANG_JPN
	 * リアルタイム抽出処理に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandC_UPDATE : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * リアルタイム抽出処理の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x6020;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * リアルタイム抽出処理の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "C_UPDATE";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandC_UPDATE() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

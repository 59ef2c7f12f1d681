/**
 * @file EQUOCommandN_REQ.cs
 * @brief EQUOCommandN_REQクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * 全データ抽出処理
	 * @class EQUOCommandN_REQ
	 * @if LANG_JPN
	 * 全データ抽出処理に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandN_REQ : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * 全データ抽出処理の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x5100;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * 全データ抽出処理の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "N_REQ";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandN_REQ() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

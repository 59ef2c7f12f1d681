/**
 * @file EQUOResponceC_UPDATE.cs
 * @brief EQUOResponceC_UPDATEクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * リアルタイム抽出処理
	 * @class EQUOResponceC_UPDATE
	 * @if LANG_JPN
	 * リアルタイム抽出処理に対するレスポンスパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOResponceC_UPDATE : EQUOResponce {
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
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceC_UPDATE( byte grammerCheckCode, byte responceCode ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
		}
	}
}

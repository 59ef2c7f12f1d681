/**
 * @file EQUOResponceT_SENSOR.cs
 * @brief EQUOResponceT_SENSORクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * センサ状態取得処理
	 * @class EQUOResponceT_SENSOR
	 * @if LANG_JPN
	 * センサ状態取得処理に対するレスポンスパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOResponceT_SENSOR : EQUOResponce {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * センサ状態取得の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x8113;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * センサ状態取得の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "T_SENSOR";

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceT_SENSOR( byte grammerCheckCode, byte responceCode ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
		}
	}
}

/**
 * @file EQUOCommandT_SENSOR.cs
 * @brief EQUOCommandT_SENSORクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * センサ状態取得処理
	 * @class EQUOCommandT_SENSOR
	 * @if LANG_JPN
	 * センサ状態取得処理に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandT_SENSOR : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * センサ状態取得処理の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x8113;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * センサ状態取得処理の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "T_SENSOR";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandT_SENSOR() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

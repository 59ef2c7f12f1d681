/**
 * @file EQUOCommandS_RTCR.cs
 * @brief EQUOCommandS_RTCRクラスの定義です。
 */
using System;

namespace EQUO.Net.Packet {
	/**
	 * 現在値読み込み
	 * @class EQUOCommandS_RTCR
	 * @if LANG_JPN
	 * 現在値読み込みに対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandS_RTCR : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * 現在値読み込みの命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x1013;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * 現在値読み込みの命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "S_RTCR";

		/**
		 * @brief コンストラクタ。
		 */
		public EQUOCommandS_RTCR() : base( COMMAND_CODE, COMMAND_NAME ) {
		}
	}
}

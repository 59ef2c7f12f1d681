/**
 * @file EQUOResponceS_RTCR.cs
 * @brief EQUOResponceS_RTCRクラスの定義です。
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet {
	/**
	 * 現在値読み込み
	 * @class EQUOResponceS_RTCR
	 * @if LANG_JPN
	 * 現在値読み込みに対するレスポンスパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOResponceS_RTCR : EQUOResponce {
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

		/** 時刻 */
		private DateTime m_time;

		/**
		 * @brief コンストラクタ。応答コードが##OKであることを想定している。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 * @param time 時刻
		 */
		public EQUOResponceS_RTCR( byte grammerCheckCode, byte responceCode, DateTime time ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
			// The time is expected to fall in years 2000 to 2255, since it is written as one byte
			// offset from 2000.
			this.m_time = time;
		}

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceS_RTCR( byte grammerCheckCode, byte responceCode ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
			// Without a time, MinValue is kept; serialising it would give Year - 2000 = -1999,
			// which the byte cast truncates.
			this.m_time = DateTime.MinValue;
		}

		/**
		 * @brief 時刻を取得します。
		 * @retval 時刻
		 */
		public DateTime Time {
			get {
				return this.m_time;
			}
		}

		/**
		 * @brief レスポンスデータブロックを作成します。
		 * @return 作成したデータブロックを返します。
		 */
		protected override List<byte> BuildResponceDataBlock() {
			List<byte> dataBlock = new List<byte>();
			// The year is sent as an offset from 2000, e.g. 2024 becomes 24 (0x18).
			dataBlock.Add( ( byte )( this.m_time.Year - 2000 ) );		// 年（-2000）
			dataBlock.Add( ( byte )this.m_time.Month );					// 月
			dataBlock.Add( ( byte )this.m_time.Day );					// 日
			dataBlock.Add( ( byte )this.m_time.Hour );					// 時
			dataBlock.Add( ( byte )this.m_time.Minute );				// 分
			dataBlock.Add( ( byte )this.m_time.Second );				// 秒

			return dataBlock;
		}

		/**
		 * @brief 文字列変換。
		 * @return 変換した文字列を返します。
		 */
		public override string ToString() {
			return String.Format( "{0}, Time = {1}", base.ToString(), this.m_time );
		}

		/**
		 * @brief 等価比較。
		 * @param obj 比較オブジェクト
		 * @retval true 等しい
		 * @retval false 等しくない
		 */
		public override bool Equals( object obj ) {
			EQUOResponceS_RTCR target = obj as EQUOResponceS_RTCR;
			if( target == null ) {
				return false;
			}
			// Time is compared to the full tick, so two replies built from times differing below
			// one second are unequal even though their bytes match.
			if( ( this.m_time != target.m_time ) ||
			    ( base.Equals( obj ) == false ) ) {
				return false;
			}
			return true;
		}

		/**
		 * @brief ハッシュコード算出。
		 * @return ハッシュコードを返します。
		 */
		public override int GetHashCode() {
			return this.m_time.GetHashCode() ^ base.GetHashCode();
		}
	}
}

/**
 * @file EQUOResponceN_REQ.cs
 * @brief EQUOResponceN_REQクラスの定義です。
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EQUO.Net.Packet {
	/**
	 * 全データ抽出処理
	 * @class EQUOResponceN_REQ
	 * @if LANG_JPN
	 * 全データ抽出処理に対するレスポンスパケットのクラスです。
	 * @endif
	 */
	public class EQUOResponceN_REQ : EQUOResponce {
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

		/** 型式番号 */
		private byte m_modelId;
		/** センサ番号 */
		private byte m_sensorId;
		/** ヘッダ1 */
		private byte m_header1;
		/** ヘッダ2 */
		private byte m_header2;
		/** 値1 */
		private Int32 m_value1;
		/** 値2 */
		private Int32 m_value2;
		/** 値3 */
		private Int32 m_value3;
		/** 値4 */
		private Int32 m_value4;
		/** 値5 */
		private Int32 m_value5;
		/** 時刻 */
		private DateTime m_time;
		/** データ無しフラグ */
		private bool m_isNoData;

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceN_REQ( byte grammerCheckCode, byte responceCode, byte modelId, byte sensorId, byte header1, byte header2,
			Int32 value1, Int32 value2, Int32 value3, Int32 value4, Int32 value5, DateTime time ) 
			: base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
			// Fills every field from the caller's decoded record and clears m_isNoData, which
			// makes GetDataBlockLength report 129 for this instance.
			this.m_modelId = modelId;
			this.m_sensorId  = sensorId;
			this.m_header1 = header1;
			this.m_header2 = header2;
			this.m_value1 = value1;
			this.m_value2 = value2; 
			this.m_value3 = value3;
			this.m_value4 = value4;
			this.m_value5 = value5;
			this.m_time = time;
			this.m_isNoData = false;
		}

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceN_REQ( byte grammerCheckCode, byte responceCode )
			: base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
			// Builds a response that carries no record: all numeric fields are zero, the time is
			// DateTime.MinValue and m_isNoData is set, so GetDataBlockLength reports 128 instead
			// of 129.
			this.m_modelId = 0;
			this.m_sensorId = 0;
			this.m_header1 = 0;
			this.m_header2 = 0;
			this.m_value1 = 0;
			this.m_value2 = 0;
			this.m_value3 = 0;
			this.m_value4 = 0;
			this.m_value5 = 0;
			this.m_time = DateTime.MinValue;
			this.m_isNoData = true;
		}

		/// <summary>
		/// This and the other value properties below only expose what a constructor stored; nothing
		/// changes them afterwards, and the no-data constructor leaves each of them at 0.
		/// </summary>
		public byte ModelId {
			get {
				return this.m_modelId;
			}
		}
		public byte SensorId {
			get {
				return this.m_sensorId;
			}
		}
		public byte Header1 {
			get {
				return this.m_header1;
			}
		}
		public byte Header2 {
			get {
				return this.m_header2;
			}
		}
		public Int32 Value1 {
			get {
				return this.m_value1;
			}
		}
		public Int32 Value2 {
			get {
				return this.m_value2;
			}
		} 
		public Int32 Value3 {
			get {
				return this.m_value3;
			}
		}
		public Int32 Value4 {
			get {
				return this.m_value4;
			}
		}
		public Int32 Value5 {
			get {
				return this.m_value5;
			}
		}
		/**
		 * @brief 時刻を取得します。
		 * @retval 時刻
		 */
		public DateTime Time {
			// Holds DateTime.MinValue when the instance came from the no-data constructor.
			get {
				return this.m_time;
			}
		}

		/**
		 * @brief データブロックを作成します。
		 * @return 作成したデータブロックを返します。
		 */
		protected override List<byte> BuildDataBlock() {
			// Lays out 12 fixed header bytes followed by the single record from
			// BuildResponceDataBlock; the order of Add calls is the wire order, so moving any line
			// shifts every later byte.
			List<byte> dataBlock = new List<byte>();
			dataBlock.Add( m_grammerCheckCode );	// 文法チェックコード
			dataBlock.Add( 0xFF );					// 装置番号
			// The command code goes high byte first: 0x5100 is written as 0x51 and then 0x00.
			dataBlock.Add( ( byte )( m_commandCode >> 8 ) );		// 電文種別コード（上位）
			dataBlock.Add( ( byte )( m_commandCode & 0xFF ) );		// 電文種別コード（下位）
			dataBlock.Add( 0x00 );					// 予約1
			dataBlock.Add( 0x00 );					// 予約2
			dataBlock.Add( 0x00 );					// 予約3
			dataBlock.Add( 0xF0 );					// 予約4
			dataBlock.Add( 0xF0 );					// 予約5
			dataBlock.Add( 0xF0 );					// 予約6
			dataBlock.Add( m_responceCode );		// 応答コード
			// The count is fixed at 1 because exactly one record is appended below.
			dataBlock.Add( 0x01 );					// データ数

			// レスポンスデータブロックを作成する。
			List<byte> responceDataBlock = BuildResponceDataBlock();
			// The record adds 32 bytes (4 single bytes, 5 four-byte values, 2 reserved bytes, 6
			// time bytes), so the whole block is 44 bytes.
			dataBlock.AddRange( responceDataBlock );

			return dataBlock;
		}

		/**
		 * @brief レスポンスデータブロックを作成します。
		 * @return 作成したデータブロックを返します。
		 */
		protected override List<byte> BuildResponceDataBlock() {
			// BitConverter.GetBytes uses the machine's byte order, and each array is then reversed
			// unconditionally; on a little-endian machine this puts the most significant byte
			// first, so 0x00000102 becomes 00 00 01 02.
			byte[] bufValue1 = BitConverter.GetBytes( m_value1 );
			Array.Reverse( bufValue1 );
			byte[] bufValue2 = BitConverter.GetBytes( m_value2 );
			Array.Reverse( bufValue2 );
			byte[] bufValue3 = BitConverter.GetBytes( m_value3 );
			Array.Reverse( bufValue3 );
			byte[] bufValue4 = BitConverter.GetBytes( m_value4 );
			Array.Reverse( bufValue4 );
			byte[] bufValue5 = BitConverter.GetBytes( m_value5 );
			Array.Reverse( bufValue5 );

			List<byte> dataBlock = new List<byte>();
			dataBlock.Add( m_modelId );							// ModelId
			dataBlock.Add( m_sensorId );						// SensorId
			dataBlock.Add( m_header1 );							// Header1
			dataBlock.Add( m_header2 );							// Header2
			dataBlock.AddRange( bufValue1 );					// Value1
			dataBlock.AddRange( bufValue2 );					// Value2
			dataBlock.AddRange( bufValue3 );					// Value3
			dataBlock.AddRange( bufValue4 );					// Value4
			dataBlock.AddRange( bufValue5 );					// Value5
			dataBlock.Add( 0xFF );								// 予約1
			dataBlock.Add( 0xFF );								// 予約2
			// The year is sent as an offset from 2000 in one byte, so 2024 is written as 24; Month
			// through Second each fit in a byte without change.
			dataBlock.Add( ( byte )( m_time.Year - 2000 ) );	// 年（-2000）
			dataBlock.Add( ( byte )( m_time.Month ) );			// 月
			dataBlock.Add( ( byte )( m_time.Day ) );			// 日
			dataBlock.Add( ( byte )( m_time.Hour ) );			// 時
			dataBlock.Add( ( byte )( m_time.Minute ) );			// 分
			dataBlock.Add( ( byte )( m_time.Second ) );			// 秒

			return dataBlock;
		}

		/**
		 * @brief データブロックの長さを求めます。
		 * @param dataBlock データブロック
		 * @return データブロックの長さ
		 */
		protected override byte GetDataBlockLength( List<byte> dataBlock ) {
			// The dataBlock argument is not inspected; the result depends only on m_isNoData,
			// which only the constructors set.
			if( this.m_isNoData )
				return 128;
			else
				return 129;
		}

		/**
		 * @brief 文字列変換。
		 * @return 変換した文字列を返します。
		 */
		public override string ToString() {
			// Starts from the base class text and appends each field; the Int32 values use eight
			// hex digits, so a negative value shows its two's complement form, such as -1 as
			// FFFFFFFF.
			StringBuilder builder = new StringBuilder();
			builder.Append( base.ToString() );
			builder.AppendFormat( ", ModelId = 0x{0:X2}", m_modelId );
			builder.AppendFormat( ", SensorId = 0x{0:X2}", m_sensorId );
			builder.AppendFormat( ", Header1 = 0x{0:X2}", m_header1 );
			builder.AppendFormat( ", Header2 = 0x{0:X2}", m_header2 );
			builder.AppendFormat( ", Value1 = 0x{0:X8}", m_value1 );
			builder.AppendFormat( ", Value2 = 0x{0:X8}", m_value2 );
			builder.AppendFormat( ", Value3 = 0x{0:X8}", m_value3 );
			builder.AppendFormat( ", Value4 = 0x{0:X8}", m_value4 );
			builder.AppendFormat( ", Value5 = 0x{0:X8}", m_value5 );
			builder.AppendFormat( ", Time = {0}", m_time );

			return builder.ToString();
		}

		/**
		 * @brief 等価比較。
		 * @param obj 比較オブジェクト
		 * @retval true 等しい
		 * @retval false 等しくない
		 */
		public override bool Equals( object obj ) {
			// The as cast yields null for null and for objects of any other type, so both give
			// false.
			EQUOResponceN_REQ target = obj as EQUOResponceN_REQ;
			if( target == null ) {
				return false;
			}
			// All four single-byte fields, all five values and the time must match, and base
			// equality is checked last.
			if( ( this.m_modelId != target.m_modelId ) ||
				( this.m_sensorId != target.m_sensorId) ||
				( this.m_header1 != target.m_header1) ||
				( this.m_header2 != target.m_header2) ||
				( this.m_value1 != target.m_value1) ||
				( this.m_value2 != target.m_value2 ) ||
				( this.m_value3 != target.m_value3 ) ||
				( this.m_value4 != target.m_value4 ) ||
				( this.m_value5 != target.m_value5 ) ||
				( this.m_time != target.m_time ) ||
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
			// XORs the hashes of the same fields that Equals compares, together with the base
			// hash, so two objects that Equals accepts produce the same hash as long as the base
			// class keeps its own Equals and GetHashCode consistent.
			return this.m_modelId.GetHashCode() ^
				   this.m_sensorId.GetHashCode() ^
				   this.m_header1.GetHashCode() ^
				   this.m_header2.GetHashCode() ^
				   this.m_value1.GetHashCode() ^
				   this.m_value2.GetHashCode() ^
				   this.m_value3.GetHashCode() ^
				   this.m_value4.GetHashCode() ^
				   this.m_value5.GetHashCode() ^
				   this.m_time.GetHashCode() ^
			       base.GetHashCode();
		}
	}
}

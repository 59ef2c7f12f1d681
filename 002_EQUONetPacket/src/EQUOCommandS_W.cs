/**
 * @file EQUOCommandS_W.cs
 * @brief EQUOCommandS_Wクラスの定義です。
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet {
	/**
	 * パラメータ設定
	 * @class EQUOCommandS_W
	 * @if LANG_JPN
	 * パラメータ設定に対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandS_W : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * パラメータ設定の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x1011;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * パラメータ設定の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "S_W";

		/** パラメータ種別 */
		private byte m_paramType;
		/** パラメータ番号 */
		private byte m_paramNo;
		/** 設定値 */
		private byte[] m_data;

		/**
		 * @brief コンストラクタ。
		 * @param paramType 設定対象のパラメータの種別
		 * @param paramNo 設定対象のパラメータの番号
		 * @param data 設定値
		 * @exception ArgumentNullException パラメータdataにNULLが指定された場合に発生。
		 * @exception ArgumentException パラメータdataの長さが4ではない場合に発生。
		 */
		public EQUOCommandS_W( byte paramType, byte paramNo, byte[] data ) : base( COMMAND_CODE, COMMAND_NAME ) {
			// A null data is rejected before the length check so the caller gets
			// ArgumentNullException rather than a NullReferenceException.
			if( data == null ) {
				throw new ArgumentNullException( "data" );
			}
			// The argument block always carries exactly four value bytes, so any other length is
			// refused here rather than sending a short or long packet.
			if( data.Length != 4 ) {
				throw new ArgumentException( "data length is not 4.", "data" );
			}

			this.m_paramType = paramType;
			this.m_paramNo = paramNo;
			// The value is copied into a private array so later changes to the caller's array do
			// not alter this command.
			this.m_data = new byte[4];
			Buffer.BlockCopy( data, 0, this.m_data, 0, 4 );
		}

		/**
		 * @brief パラメーター種別を取得します。
		 * @return パラメーター種別
		 */
		public byte ParamType {
			get {
				return this.m_paramType;
			}
		}

		/**
		 * @brief パラメーター番号を取得します。
		 * @return パラメーター番号
		 */
		public byte ParamNo {
			get {
				return this.m_paramNo;
			}
		}

		/**
		 * @brief 設定値を取得します。
		 * @return 設定値
		 */
		public byte[] Data {
			get {
				return this.m_data;
			}
		}

		/**
		 * @brief 引数ブロックを作成します。
		 * @return 作成した引数ブロックを返します。
		 */
		protected override List<byte> BuildArgBlock() {
			List<byte> argBlock = new List<byte>();
			// Order on the wire is type, number, then the four value bytes, six bytes in all.
			argBlock.Add( this.m_paramType );
			argBlock.Add( this.m_paramNo );
			argBlock.AddRange( this.m_data );
			return argBlock;
		}

		/**
		 * @brief 文字列変換。
		 * @return 変換した文字列を返します。
		 */
		public override string ToString() {
			// The four value bytes print as one hex run in stored order, e.g. 01 02 03 04 gives
			// Data = 0x01020304.
			return String.Format( "{0}, ParamType = 0x{1:X2}, ParamNo = 0x{2:X2}, Data = 0x{3:X2}{4:X2}{5:X2}{6:X2}",
			                      base.ToString(),
			                      this.m_paramType,
			                      this.m_paramNo,
			                      this.m_data[0],
			                      this.m_data[1],
			                      this.m_data[2],
			                      this.m_data[3] );
		}

		/**
		 * @brief 等価比較。
		 * @param obj 比較オブジェクト
		 * @retval true 等しい
		 * @retval false 等しくない
		 */
		public override bool Equals( object obj ) {
			EQUOCommandS_W target = obj as EQUOCommandS_W;
			if( target == null ) {
				return false;
			}
			if( ( this.m_paramType != target.m_paramType ) ||
			    ( this.m_paramNo != target.m_paramNo ) ||
			    ( base.Equals( obj ) == false ) ) {
				return false;
			}
			// Both arrays are always four bytes long, so indexing the target by this length cannot
			// overrun.
			for( int index = 0; index < this.m_data.Length; index++ ) {
				if( this.m_data[index] != target.m_data[index] ) {
					return false;
				}
			}
			return true;
		}

		/**
		 * @brief ハッシュコード算出。
		 * @return ハッシュコードを返します。
		 */
		public override int GetHashCode() {
			// The four value bytes pack into one 32-bit number, first byte highest, e.g. 01 02 03
			// 04 gives 0x01020304.
			UInt32 data = ( UInt32 )( this.m_data[0] << 24 |
									  this.m_data[1] << 16 |
				                      this.m_data[2] << 8 |
				                      this.m_data[3] );
			return this.m_paramType.GetHashCode() ^
			       this.m_paramNo.GetHashCode() ^
			       data.GetHashCode() ^
			       base.GetHashCode();
		}
	}
}

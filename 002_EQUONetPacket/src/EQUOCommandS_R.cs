/**
 * @file EQUOCommandS_R.cs
 * @brief EQUOCommandS_Rクラスの定義です。
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet {
	/**
	 * パラメータ読み込み
	 * @class EQUOCommandS_R
	 * @if LANG_JPN
	 * パラメータ読み込みに対するコマンドパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOCommandS_R : EQUOCommand {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * パラメータ読み込みの命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x1010;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * パラメータ読み込みの命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "S_R";

		/** パラメータ種別 */
		private byte m_paramType;
		/** パラメータ番号 */
		private byte m_paramNo;

		/**
		 * @brief コンストラクタ。
		 * @param paramType 読み込み対象のパラメータの種別
		 * @param paramNo 読み込み対象のパラメータの番号
		 */
		public EQUOCommandS_R( byte paramType, byte paramNo ) : base( COMMAND_CODE, COMMAND_NAME ) {
			// Type and number are stored as given; no range is checked here.
			this.m_paramType = paramType;
			this.m_paramNo = paramNo;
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
		 * @brief 引数ブロックを作成します。
		 * @return 作成した引数ブロックを返します。
		 */
		protected override List<byte> BuildArgBlock() {
			List<byte> argBlock = new List<byte>();
			// The argument block is two bytes, type first then number, the same leading pair the
			// write command sends.
			argBlock.Add( this.m_paramType );
			argBlock.Add( this.m_paramNo );
			return argBlock;
		}

		/**
		 * @brief 文字列変換。
		 * @return 変換した文字列を返します。
		 */
		public override string ToString() {
			// Both bytes print as two hex digits, e.g. type 1 and number 10 give ParamType = 0x01,
			// ParamNo = 0x0A.
			return String.Format( "{0}, ParamType = 0x{1:X2}, ParamNo = 0x{2:X2}",
			                      base.ToString(),
			                      this.m_paramType,
			                      this.m_paramNo );
		}

		/**
		 * @brief 等価比較。
		 * @param obj 比較オブジェクト
		 * @retval true 等しい
		 * @retval false 等しくない
		 */
		public override bool Equals( object obj ) {
			EQUOCommandS_R target = obj as EQUOCommandS_R;
			if( target == null ) {
				return false;
			}
			// Two read commands are equal only when type, number and the base fields all match.
			if( ( this.m_paramType != target.m_paramType ) ||
			    ( this.m_paramNo != target.m_paramNo ) ||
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
			// XOR means swapped type and number give the same hash; Equals still tells them apart.
			return this.m_paramType.GetHashCode() ^
			       this.m_paramNo.GetHashCode() ^			       
			       base.GetHashCode();
		}
	}
}

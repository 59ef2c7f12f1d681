/**
 * @file EQUOResponceT_KEY.cs
 * @brief EQUOResponceT_KEYクラスの定義です。
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet {
	/**
	 * キースイッチ状態取得
	 * @class EQUOResponceT_KEY
	 * @if LANG_JPN
	 * キースイッチ状態取得に対するレスポンスパケットのコラムクラスです。
	 * @endif
	 */
	public class EQUOResponceT_KEY : EQUOResponce {
		/**
		 * 命令コード
		 * @var COMMAND_CODE
		 * @if LANG_JPN
		 * キースイッチ状態取得の命令コードです。
		 * @endif
		 */
		public const UInt16 COMMAND_CODE = 0x8111;

		/**
		 * 命令名称
		 * @var COMMAND_NAME
		 * @if LANG_JPN
		 * キースイッチ状態取得の命令名称です。
		 * @endif
		 */
		public const string COMMAND_NAME = "T_KEY";

		/** キースイッチ状態 */
		public byte m_keyState;

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 * @param keyState キースイッチ状態
		 */
		public EQUOResponceT_KEY( byte grammerCheckCode, byte responceCode, byte keyState ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
			// The second constructor leaves the key state at the field default of zero.
			this.m_keyState = keyState;
		}

		/**
		 * @brief コンストラクタ。
		 * @param grammerCheckCode 文法チェックコード
		 * @param responceCode 応答コード
		 */
		public EQUOResponceT_KEY( byte grammerCheckCode, byte responceCode ) : base( COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode ) {
		}

		/**
		 * @brief キースイッチ状態を取得します。
		 * @return キースイッチ状態
		 */
		public byte KeyState {
			get {
				return this.m_keyState;
			}
		}

		/**
		 * @brief レスポンスデータブロックを作成します。
		 * @return 作成したレスポンスデータブロックを返します。
		 */
		protected override List<byte> BuildResponceDataBlock() {
			List<byte> responceDataBlock = new List<byte>();
			// The reply data is a single byte holding the key state.
			responceDataBlock.Add( this.m_keyState );
			return responceDataBlock;
		}

		/**
		 * @brief 文字列変換。
		 * @return 変換した文字列を返します。
		 */
		public override string ToString() {
			// The key state prints as two hex digits, e.g. 5 gives KeyState = 0x05.
			return String.Format( "{0}, KeyState = 0x{1:X2}", base.ToString(), this.m_keyState );
		}

		/**
		 * @brief 等価比較。
		 * @param obj 比較オブジェクト
		 * @retval true 等しい
		 * @retval false 等しくない
		 */
		public override bool Equals( object obj ) {
			EQUOResponceT_KEY target = obj as EQUOResponceT_KEY;
			if( target == null ) {
				return false;
			}
			// The key state is checked before the base comparison, so a cheap byte mismatch
			// returns early.
			if( ( this.m_keyState != target.m_keyState ) ||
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
			// Key state and base hashes are combined with XOR, matching the fields used in Equals.
			return this.m_keyState.GetHashCode() ^ base.GetHashCode();
		}
	}
}

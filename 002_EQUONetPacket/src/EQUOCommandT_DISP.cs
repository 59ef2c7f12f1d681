/*
 * Builds the outgoing command for code 0x8110, which carries one argument byte, the display type.
 * BuildArgBlock hands that byte to the EQUOCommand base for encoding. Equals, GetHashCode and
 * ToString extend the base versions with the display type.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(T-DISP(0x8110)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandT_DISP
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8110;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "T_DISP";
        
        /// <summary>
        /// The display type given at construction. It never changes afterwards and is sent as the
        /// only argument byte.
        /// </summary>
        private byte m_dispType;

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        /// <param name="dispType">表示タイプ</param>
        public EQUOCommandT_DISP(byte dispType)
            : base(COMMAND_CODE, COMMAND_NAME)
        {
            m_dispType = dispType;
        }

        /// <summary>
        /// 表示タイプを取得する
        /// </summary>
        public byte DispType
        {
            get { return m_dispType; }
        }

        /// <summary>
        /// 引数のコードリストを作成する処理を継承先で実装する
        /// </summary>
        /// <remarks>
        /// 引数を使用しないコマンドの場合は空のコードリストを返す必要があります．
        /// </remarks>
        /// <returns>引数のコードリスト</returns>
        protected override List<byte> BuildArgBlock()
        {
            List<byte> argBlock = new List<byte>();
            // A one-byte argument block: the display type, passed through unchanged.
            argBlock.Add(m_dispType);

            return argBlock;
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            return string.Format("{0}, DispType = 0x{1:X2}",
                base.ToString(), m_dispType);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOCommandT_DISP target = obj as EQUOCommandT_DISP;
            if (target == null) return false;

            // Equal only when the display type matches and the base comparison also holds.
            if ((this.m_dispType != target.m_dispType) ||
                ( !base.Equals(obj)))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// ハッシュ関数
        /// </summary>
        /// <returns>ハッシュ値</returns>
        public override int GetHashCode()
        {
            // Combines the display type with the base hash, the same fields that Equals compares.
            return m_dispType.GetHashCode() ^ base.GetHashCode();
        }
    }
}

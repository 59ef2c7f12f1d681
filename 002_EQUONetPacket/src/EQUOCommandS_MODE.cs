/*
 * Builds the outgoing command for code 0x1020, which carries one byte of arguments: the display
 * mode passed to the constructor. BuildArgBlock supplies that byte to the EQUOCommand base when
 * the command is turned into text. Equals, GetHashCode and ToString add the mode to what the base
 * class already covers.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(S-MODE(0x1020)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandS_MODE
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x1020;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_MODE";

        /// <summary>
        /// LCD表示画面
        /// </summary>
        private byte m_mode;

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        /// <param name="mode">LCD表示画面</param>
        public EQUOCommandS_MODE(byte mode)
            : base(COMMAND_CODE, COMMAND_NAME)
        {
            m_mode = mode;
        }

        /// <summary>
        /// LCD表示画面を取得する
        /// </summary>
        public byte Mode
        {
            get { return m_mode; }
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
            // The argument block is exactly one byte, the mode, sent as given without any range
            // check.
            argBlock.Add(m_mode);

            return argBlock;
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            // The mode is shown as two hex digits. For example, mode 3 appears as "Mode = 0x03".
            return string.Format("{0}, Mode = 0x{1:X2}",
                base.ToString(), m_mode);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOCommandS_MODE target = obj as EQUOCommandS_MODE;
            if (target == null) return false;

            // The as-cast has already rejected null and other types. The mode is compared before
            // the base comparison runs.
            if ((this.m_mode != target.m_mode) ||
                (!base.Equals(obj)))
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
            // XORs the mode's hash with the base hash, so commands that differ only in mode
            // usually hash differently.
            return m_mode.GetHashCode() ^ base.GetHashCode();
        }
    }
}

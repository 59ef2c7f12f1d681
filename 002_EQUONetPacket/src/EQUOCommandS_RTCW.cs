/*
 * Builds the outgoing command for code 0x1014, which carries a clock setting as six one-byte
 * arguments. The DateTime given to the constructor is split into year offset, month, day, hour,
 * minute and second when BuildArgBlock is called. Equals and GetHashCode also take the time into
 * account. EQUOResponceParserS_RTCR reads the same six-byte layout back, adding 2000 to the first
 * byte.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド(S-RTCW(0x1014)コマンド)送信パケットクラス
    /// </summary>
    public class EQUOCommandS_RTCW
        : EQUOCommand
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x1014;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_RTCW";

        /// <summary>CLOCK TIME 設定値</summary>
        public DateTime m_time;

        /// <summary>
        /// EQUOコマンドを生成する
        /// </summary>
        public EQUOCommandS_RTCW(DateTime time)
            : base(COMMAND_CODE, COMMAND_NAME)
        {
            m_time = time;
        }

        /// <summary>
        /// CLOCK TIME 設定値を取得する
        /// </summary>
        public DateTime Time
        {
            get { return m_time; }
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
            // The year is sent as an offset from 2000, so 2024 becomes 24. Only years 2000 to 2255
            // fit in the byte. The other parts are sent as plain numbers, and milliseconds are
            // dropped.
            argBlock.Add((byte)(m_time.Year - 2000));
            argBlock.Add((byte)m_time.Month);
            argBlock.Add((byte)m_time.Day);
            argBlock.Add((byte)m_time.Hour);
            argBlock.Add((byte)m_time.Minute);
            argBlock.Add((byte)m_time.Second);

            return argBlock;
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            return string.Format("{0}, Time = {1}",
                base.ToString(), m_time);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOCommandS_RTCW target = obj as EQUOCommandS_RTCW;
            if (target == null) return false;

            // DateTime equality compares ticks, so two times that differ only in milliseconds
            // count as different here, even though both produce the same argument bytes.
            if ((this.m_time != target.m_time) ||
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
            // XORs the time's hash with the base hash, to match the fields compared in Equals.
            return m_time.GetHashCode() ^ base.GetHashCode();
        }
    }
}

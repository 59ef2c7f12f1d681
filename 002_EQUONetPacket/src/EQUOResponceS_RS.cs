/*
 * Holds the 0x1000 reply: an error code, a status byte, a data count, a card-presence byte and an
 * alarm byte. EQUOResponceParserS_RS fills it from a received block. BuildResponceDataBlock writes
 * the same seven bytes back in the same order and widths. The two-argument constructor zeros every
 * field for replies that carry no data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(S-RS(0x1000)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceS_RS
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x1000;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_RS";
        
        /// <summary>
        /// Field order here follows the wire order at offsets 14 to 20: two bytes of error code,
        /// one status byte, two bytes of count, and one byte each for card and alarm.
        /// </summary>
        private ushort m_errorCode;
        private byte m_status;
        private ushort m_dataCount;
        private byte m_sdExists;
        private byte m_alarmState;

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        /// <param name="errorCode">エラーコード</param>
        /// <param name="status">ステータス</param>
        /// <param name="dataCount">測定データレングス</param>
        /// <param name="sdExists">SDカード有無</param>
        /// <param name="alarmState">アラーム／ウォーニング</param>
        public EQUOResponceS_RS(byte grammerCheckCode, byte responceCode, ushort errorCode, byte status, ushort dataCount, byte sdExists, byte alarmState)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            m_errorCode = errorCode;
            m_status = status;
            m_dataCount = dataCount;
            m_sdExists = sdExists;
            m_alarmState = alarmState;
        }

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// 文法エラー時およびエラー応答時のデータ部不要コマンドに使用
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceS_RS(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            // These zero values are what callers see when an error reply arrived without a data
            // block.
            m_errorCode = 0;
            m_status = 0;
            m_dataCount = 0;
            m_sdExists = 0;
            m_alarmState = 0;
        }

        /// <summary>
        /// エラーコードを取得する
        /// </summary>
        public ushort ErrorCode
        {
            get { return m_errorCode; }
        }

        /// <summary>
        /// ステータスを取得する
        /// </summary>
        public byte Status
        {
            get { return m_status; }
        }

        /// <summary>
        /// 測定データレングスを取得する
        /// </summary>
        public ushort DataCount
        {
            get { return m_dataCount; }
        }

        /// <summary>
        /// SDカード有無を取得する
        /// </summary>
        public byte SDExists
        {
            get { return m_sdExists; }
        }

        /// <summary>
        /// アラーム／ウォーニングを取得する
        /// </summary>
        public byte AlarmState
        {
            get { return m_alarmState; }
        }

        /// <summary>
        /// データ部のコードリストを作成する処理を継承先で実装する
        /// </summary>
        /// <remarks>
        /// データ部を使用しないコマンドの場合は空のコードリストを返す必要があります．
        /// </remarks>
        /// <returns>データ部のコードリスト</returns>
        protected override List<byte> BuildResponceDataBlock()
        {
            // BitConverter returns bytes in host order. Reversing them puts the high byte first on
            // a little-endian host, so 300 becomes 0x01 0x2C, the order the parser reads.
            byte[] errorCodeBytes = BitConverter.GetBytes(m_errorCode);
            Array.Reverse(errorCodeBytes);
            byte[] dataCountBytes = BitConverter.GetBytes(m_dataCount);
            Array.Reverse(dataCountBytes);

            // Seven bytes are built: error code, status, count, card flag, alarm state.
            List<byte> dataBlock = new List<byte>();
            dataBlock.AddRange(errorCodeBytes);
            dataBlock.Add(m_status);
            dataBlock.AddRange(dataCountBytes);
            dataBlock.Add(m_sdExists);
            dataBlock.Add(m_alarmState);
            return dataBlock;
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            return string.Format("{0}, ErrorCode = 0x{1:X4}, Status = 0x{2:X2}, DataCount = 0x{3:X4}, SDExists = 0x{4:X2}, AlarmState = 0x{5:X2}",
                base.ToString(), m_errorCode, m_status, m_dataCount, m_sdExists, m_alarmState);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOResponceS_RS target = obj as EQUOResponceS_RS;
            if (target == null) return false;

            // All five payload fields must match, and then the base comparison must hold as well.
            if ((this.m_errorCode != target.m_errorCode) ||
                (this.m_status != target.m_status) ||
                (this.m_dataCount != target.m_dataCount) ||
                (this.m_sdExists != target.m_sdExists) ||
                (this.m_alarmState != target.m_alarmState) ||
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
            // XORs every field that Equals compares together with the base hash. Equal objects
            // therefore share a hash, though different field values can still collide.
            return m_errorCode.GetHashCode() ^ m_status.GetHashCode() ^ m_dataCount.GetHashCode() ^ m_sdExists.GetHashCode() ^ m_alarmState.GetHashCode() ^ base.GetHashCode();
        }
    }
}

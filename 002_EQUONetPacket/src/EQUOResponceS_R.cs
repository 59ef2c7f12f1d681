/*
 * Holds the 0x1010 reply, whose only payload is four raw bytes. EQUOResponceParserS_R builds it,
 * and BuildResponceDataBlock gives the same four bytes back when the base class encodes the
 * response. Both constructors leave m_data as a four-byte array, which ToString and GetHashCode
 * index directly.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(S-R(0x1010)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceS_R
        : EQUOResponce
    {

        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x1010;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_R";

        /// <summary>
        /// 受信データ
        /// </summary>
        public byte[] m_data;

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        /// <param name="data">受信データ</param>
        public EQUOResponceS_R(byte grammerCheckCode, byte responceCode, byte[] data)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            if(data == null) throw new ArgumentNullException("data");
            // The data must be exactly four bytes, so ToString and GetHashCode can read indexes 0
            // to 3.
            if(data.Length != 4) throw new ArgumentException("data length is not 4.");

            m_data = new byte[4];
            // The bytes are copied into a new array of this object's own, so later changes to the
            // caller's array do not show here.
            Buffer.BlockCopy(data, 0, m_data, 0, data.Length);
        }

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// 文法エラー時およびエラー応答時のデータ部不要コマンドに使用
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceS_R(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            // The no-data form still allocates four zero bytes, so the accessors behave the same
            // as for a full reply.
            m_data = new byte[4];
        }

        /// <summary>
        /// 受信データを取得する
        /// </summary>
        public byte[] Data
        {
            get { return m_data; }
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
            List<byte> dataBlock = new List<byte>();
            // The four stored bytes are emitted in order, the same bytes the parser took from
            // offsets 14 to 17.
            dataBlock.AddRange(m_data);

            return dataBlock;
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            // The four bytes print as one hex number. For example, {0x00, 0x01, 0x02, 0xFF} shows
            // as "Data = 0x000102FF".
            return string.Format("{0}, Data = 0x{1:X2}{2:X2}{3:X2}{4:X2}",
                base.ToString(),
                m_data[0],
                m_data[1],
                m_data[2],
                m_data[3]);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOResponceS_R target = obj as EQUOResponceS_R;
            if (target == null) return false;

            // Lengths are checked first, so the loop below cannot index past the shorter array.
            if (m_data.Length != target.m_data.Length || !base.Equals(obj))
            {
                return false;
            }

            for (int i = 0; i < this.m_data.Length; i++)
            {
                if (this.m_data[i] != target.m_data[i])
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// ハッシュ関数
        /// </summary>
        /// <returns>ハッシュ値</returns>
        public override int GetHashCode()
        {
            // Packs the bytes high byte first into one value. For example, {0x00, 0x01, 0x02,
            // 0xFF} gives 0x000102FF, which is then XORed with the base hash.
            uint residue = ((uint)((((uint)m_data[0] << 24) + ((uint)m_data[1] << 16)) + ((uint)m_data[2] << 8) + m_data[3]));
            return residue.GetHashCode() ^ base.GetHashCode();
        }
    }
}

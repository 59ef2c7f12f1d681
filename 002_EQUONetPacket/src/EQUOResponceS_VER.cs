/*
 * Holds the 0x8004 reply: model id, two version bytes, a release number and a serial number of up
 * to eight ASCII characters. EQUOResponceParserS_VER fills it. BuildResponceDataBlock writes it
 * back as four single bytes followed by a serial field padded to exactly eight bytes. The
 * two-argument constructor gives zeros and an empty serial when the reply carries no data.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(S-VER(0x8004)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceS_VER
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8004;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "S_VER";
        
        /// <summary>
        /// The four single-byte fields keep the order of offsets 14 to 17 in the received block.
        /// </summary>
        private byte m_modelId;
        private byte m_majorVersion;
        private byte m_minorVersion;
        private byte m_releaseNo;
        private string m_serialNo;

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        /// <param name="modelId">機種ID(機種毎固定値)</param>
        /// <param name="majorVersion">メジャーバージョン</param>
        /// <param name="minorVersion">マイナーバージョン</param>
        /// <param name="releaseNo">リリース番号</param>
        /// <param name="serialNo">シリアル番号</param>
        public EQUOResponceS_VER(byte grammerCheckCode, byte responceCode, byte modelId, byte majorVersion, byte minorVersion, byte releaseNo, string serialNo)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            if(serialNo == null) throw new ArgumentNullException("serialNo");
            // The eight-character limit ensures the serial fits into the fixed eight-byte field in
            // BuildResponceDataBlock.
            if(serialNo.Length > 8) throw new ArgumentException("SerialNo length is too long. Max = 8.", "serialNo");

            m_modelId = modelId;
            m_majorVersion = majorVersion;
            m_minorVersion = minorVersion;
            m_releaseNo = releaseNo;
            m_serialNo = serialNo;
        }

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// 文法エラー時およびエラー応答時のデータ部不要コマンドに使用
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceS_VER(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            m_modelId = 0;
            m_majorVersion = 0;
            m_minorVersion = 0;
            m_releaseNo = 0;
            // An empty string, not null, so ToString, Equals and GetHashCode can use the serial
            // without a null check.
            m_serialNo = "";
        }

        /// <summary>
        /// 機種IDを取得する
        /// </summary>
        public byte ModelId
        {
            get { return m_modelId; }
        }

        /// <summary>
        /// メジャーバージョンを取得する
        /// </summary>
        public byte MajorVersion
        {
            get { return m_majorVersion; }
        }

        /// <summary>
        /// マイナーバージョンを取得する
        /// </summary>
        public byte MinorVersion
        {
            get { return m_minorVersion; }
        }

        /// <summary>
        /// リリース番号を取得する
        /// </summary>
        public byte ReleaseNo
        {
            get { return m_releaseNo; }
        }

        /// <summary>
        /// シリアル番号を取得する
        /// </summary>
        public string SerialNo
        {
            get { return m_serialNo; }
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
            // SERIAL NO : 装置のシリアル番号
            // データがASCIIで8文字に満たない場合，0x00で埋める
            byte[] serialNoBytes = new byte[8];
            // ASCII encoding gives one byte per character, with characters it cannot map becoming
            // '?'. The byte count therefore equals the string length, which is at most eight.
            byte[] tmp = Encoding.ASCII.GetBytes(m_serialNo);
            // The copy fills from the start, and the rest stays 0x00. For example, "AB" becomes 41
            // 42 followed by six zero bytes, which the parser trims back to "AB".
            Buffer.BlockCopy(tmp, 0, serialNoBytes, 0, tmp.Length);

            // Twelve bytes in total: the four single fields, then the eight-byte serial.
            List<byte> dataBlock = new List<byte>();
            dataBlock.Add(m_modelId);
            dataBlock.Add(m_majorVersion);
            dataBlock.Add(m_minorVersion);
            dataBlock.Add(m_releaseNo);           
            dataBlock.AddRange(serialNoBytes);
            return dataBlock;
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            return string.Format("{0}, ModelId = 0x{1:X2}, MajorVersion = 0x{2:X2}, MinorVersion = 0x{3:X2}, ReleaseNo = 0x{4:X2}, SerialNo = {5}",
                base.ToString(), m_modelId, m_majorVersion, m_minorVersion, m_releaseNo, m_serialNo);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOResponceS_VER target = obj as EQUOResponceS_VER;
            if (target == null) return false;

            // The string != operator compares content, so two equal serial numbers held in
            // separate string objects still match.
            if ((this.m_modelId != target.m_modelId) ||
                (this.m_majorVersion != target.m_majorVersion) ||
                (this.m_minorVersion != target.m_minorVersion) ||
                (this.m_releaseNo != target.m_releaseNo) ||
                (this.m_serialNo != target.m_serialNo) ||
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
            // XORs every field compared in Equals, including the serial's content hash, with the
            // base hash.
            return m_modelId.GetHashCode() ^ m_majorVersion.GetHashCode() ^ m_minorVersion.GetHashCode() ^ m_releaseNo.GetHashCode() ^ m_serialNo.GetHashCode() ^ base.GetHashCode();
        }
    }
}

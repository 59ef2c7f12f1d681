/*
 * Holds the 0x8012 reply, whose payload is a single status byte. EQUOResponceParserT_KEY builds
 * it. BuildResponceDataBlock gives the same byte back for the base class to encode. The
 * two-argument constructor is used when an error reply carries no data.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(T-KEY(0x8012)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceT_KEY
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8012;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "T_KEY";
        
        /// <summary>
        /// Set only by the three-argument constructor. With the two-argument form it keeps the
        /// default value 0.
        /// </summary>
        private byte m_responceStatus;
        

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        /// <param name="responceStatus">応答ステータス</param>
        public EQUOResponceT_KEY(byte grammerCheckCode, byte responceCode, byte responceStatus)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            m_responceStatus = responceStatus;
        }

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// 文法エラー時およびエラー応答時のデータ部不要コマンドに使用
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceT_KEY(byte grammerCheckCode, byte responceCode)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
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
            // Always one byte. A reply built without data still emits a 0 here.
            dataBlock.Add(m_responceStatus);
            return dataBlock;
        }

        /// <summary>
        /// 応答ステータスを取得する
        /// </summary>
        public byte ResponceStatus
        {
            get { return m_responceStatus; }
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            return string.Format("{0}, ResponceStatus = 0x{1:X2}",
                base.ToString(), m_responceStatus);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOResponceT_KEY target = obj as EQUOResponceT_KEY;
            if (target == null) return false;

            // Equal only when the status bytes match and the base comparison also holds.
            if ((this.m_responceStatus != target.m_responceStatus) ||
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
            // XORs the status with the base hash, the same pair that Equals compares.
            return m_responceStatus.GetHashCode() ^ base.GetHashCode();
        }
    }
}

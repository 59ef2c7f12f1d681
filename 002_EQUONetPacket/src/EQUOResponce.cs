/*
 * Writes the data block of every response packet and carries the two status bytes that a response
 * adds: a grammar check code placed before the 0xFF marker and a result code after the fixed
 * filler bytes. The block is the grammar check code, 0xFF, the big-endian command code, three
 * 0x00, three 0xF0, the result code and then the bytes from BuildResponceDataBlock. EQUOPacket
 * wraps this into a packet of 15 bytes plus that data, and EQUOResponceParser reads the same
 * offsets back.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUO Responceパケットの基底クラスです。
    /// </summary>
    public abstract class EQUOResponce : EQUOPacket
    {
        //-----------------------------------------------------------------
        // フィールド

        // 文法チェックコードです。
        protected byte m_grammerCheckCode;

        // 結果コードです。
        protected byte m_responceCode;

        //-----------------------------------------------------------------
        // メソッド

        protected EQUOResponce(UInt16 commandCode, String commandName, byte grammerCheckCode, byte responceCode) :
            base(commandCode, commandName)
        {
            m_grammerCheckCode = grammerCheckCode;
            m_responceCode = responceCode;
        }

        // 文法チェックコードを取得します。
        public byte GrammerCheckCode
        {
            get
            {
                return m_grammerCheckCode;
            }
        }
        
        // 結果コードを取得します。
        public byte ResponceCode
        {
            get
            {
                return m_responceCode;
            }
        }

        // データブロックを作成します。
        protected override List<byte> BuildDataBlock()
        {
            List<byte> buf = new List<byte>();

            // 文法チェックコード
            buf.Add(m_grammerCheckCode);

            // フラグ
            // Responceのときは0xFF
            buf.Add(0xFF);

            // コマンドコード
            buf.Add((byte)(m_commandCode >> 8));
            // The three 0x00 come before the three 0xF0 here, the reverse of EQUOCommand, and
            // EQUOResponceParser checks this order.
            buf.Add((byte)(m_commandCode & 0xFF));

            // チェックコード
            // Responceのときは0x00, 0x00, 0x00
            buf.Add(0x00);
            buf.Add(0x00);
            buf.Add(0x00);

            // 処理区分
            // Responceのときは0xF0, 0xF0, 0xF0
            buf.Add(0xF0);
            buf.Add(0xF0);
            buf.Add(0xF0);

            // 応答コード
            buf.Add(m_responceCode);

            // 引数データ
            List<byte> wkResponceDataBlock = BuildResponceDataBlock();
            // With no extra data, for example in EQUOResponceC_INIT, the packet is 15 bytes, the
            // minimum that EQUOResponceParser accepts.
            buf.AddRange(wkResponceDataBlock);

            return buf;
        }

        // Responce用のデータブロックを作成します。
        //
        // ResponceCodeによっては、値が存在しない場合があります。
        // そのときは空のリストを返却してください。
        protected virtual List<byte> BuildResponceDataBlock()
        {
            List<byte> buf = new List<byte>();

            return buf;
        }

        public override String ToString()
        {
            return String.Format("RES, 0x{0:X4}:{1}, GrammerCheckCode = 0x{2:X2}, ResponceCode = 0x{3:X2}", m_commandCode, m_commandName, m_grammerCheckCode, m_responceCode);
        }

        public override bool Equals(object obj)
        {
            EQUOResponce responce = obj as EQUOResponce;
            if (responce == null)
            {
                return false;
            }

            // Both status bytes must match as well as the code and name, so two responses to the
            // same command that differ only in result code are unequal.
            if ((m_grammerCheckCode != responce.m_grammerCheckCode) || (m_responceCode != responce.m_responceCode) || (base.Equals(obj) == false))
            {
                return false;
            }

            return true;
        }

        public override int GetHashCode()
        {
            return m_grammerCheckCode.GetHashCode() ^ m_responceCode.GetHashCode() ^ base.GetHashCode();
        }
    }
}

/*
 * Writes the data block that every command packet shares: fixed marker and filler bytes around the
 * two-byte command code, followed by whatever the subclass's BuildArgBlock returns.
 * EQUOPacket.ToByteArrayData wraps this block, and EQUOCommandParser.Parse checks the same fixed
 * bytes at offsets 3 to 12 of the full packet.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUO Commandパケットの基底クラスです。
    /// </summary>
    public abstract class EQUOCommand : EQUOPacket
    {
        //-----------------------------------------------------------------
        // メソッド
        
        protected EQUOCommand(UInt16 commandCode, String commandName) : 
            base(commandCode, commandName)
        {
        }
        
        // データブロックを作成します。
        protected override List<byte> BuildDataBlock()
        {
            List<byte> buf = new List<byte>();

            // フラグ
            // 0xFF
            buf.Add(0xFF);

            // コマンドコード
            buf.Add((byte)(m_commandCode >> 8));
            // The code is written big-endian, so 0x6011 becomes 0x60, 0x11; the parser rebuilds it
            // from offsets 4 and 5.
            buf.Add((byte)(m_commandCode & 0xFF));
            
            // チェックコード
            // 0xF0, 0xF0, 0xF0
            buf.Add(0xF0);
            buf.Add(0xF0);
            buf.Add(0xF0);

            // 処理区分
            // Commandのときは0x00
            buf.Add(0x00);

            // 結果コード
            // Commandのときは0x00
            buf.Add(0x00);

            // 結果コード
            // Commandのときは0x00
            buf.Add(0x00);

            // フラグ
            // 0xFF
            buf.Add(0xFF);

            // 引数データ
            List<byte> wkArgBlock = BuildArgBlock();
            // Arguments always follow the ten fixed bytes, so a command with n argument bytes
            // gives a packet of 14 + n bytes.
            buf.AddRange(wkArgBlock);

            return buf;
        }
        
        // 引数データブロックを作成します。
        //
        // 引数なしの場合は、空のリストを返却します。
        protected virtual List<byte> BuildArgBlock()
        {
            List<byte> buf = new List<byte>();

            return buf;
        }

        public override String ToString()
        {
            return String.Format("COM, 0x{0:X4}:{1}", m_commandCode, m_commandName);
        }
    }
}

/*
 * Serializes any packet into its wire form. That form is the two leading bytes 0xAA and 0x55, a
 * one-byte length of the subclass's data block, the block itself, and an XOR checksum over
 * everything before it. Subclasses supply only BuildDataBlock and may override GetDataBlockLength.
 * ToStringData calls ToByteArrayData and hex-encodes the result. Base equality and hashing use
 * only the command code and name.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// すべてのEQUOパケットの基底となるクラスです。
    /// 
    /// Request packet, Response packetの抽象化となります。
    /// </summary>
    public abstract class EQUOPacket
    {
        //-----------------------------------------------------------------
        // フィールド

        // コマンドコードです。
        protected UInt16 m_commandCode;

        // コマンド名です。
        protected String m_commandName;

        //-----------------------------------------------------------------
        // メソッド

        protected EQUOPacket(UInt16 commandCode, String commandName)
        {
            m_commandCode = commandCode;
            m_commandName = commandName;
        }

        // コマンドコードを取得します。
        public UInt16 CommandCode
        {
            get
            {
                return m_commandCode;
            }
        }
        
        // コマンド名を取得します。
        public String CommandName
        {
            get
            {
                return m_commandName;
            }
        }
        
        // バイト列にシリアライズします。
        public byte[] ToByteArrayData()
        {
            List<byte> buf = new List<byte>();

            // SOH
            // 0xAA
            buf.Add((byte)0xAA);

            // SO
            // 0x55
            buf.Add((byte)0x55);

            // データブロック
            List<byte> dataBlock = BuildDataBlock();

            // データブロック長
            buf.Add((byte)GetDataBlockLength(dataBlock));

            // データブロック
            buf.AddRange(dataBlock);

            // CRC
            byte wkCRC = EQUONetUtil.CalcCRC(buf);
            // The checksum covers the two header bytes, the length byte and the block added so
            // far, and it is appended last so it does not include itself.
            buf.Add(wkCRC);

            return buf.ToArray();
        }
        
        // 文字列にシリアライズします。
        public String ToStringData()
        {
            // バイト列データを作って、
            byte[] wkData = ToByteArrayData();

            // 文字列に変換して返します。
            return EQUONetUtil.ByteArrayToString(wkData);
        }
        
        // データブロックを作成します。
        protected abstract List<byte> BuildDataBlock();

        // データブロック長を取得します。
        protected virtual byte GetDataBlockLength(List<byte> dataBlock)
        {
            // The count is cast to byte, so a block longer than 255 bytes wraps, e.g. 256 becomes
            // 0.
            return (byte)dataBlock.Count;
        }

        public override bool Equals(object obj)
        {
            EQUOPacket packet = obj as EQUOPacket;
            if (packet == null)
            {
                return false;
            }

            // At this level any two packets with the same code and name are equal; subclasses such
            // as EQUOResponce and EQUOCommandT_ALARM add their own fields before calling this.
            if ((m_commandCode != packet.m_commandCode) || (m_commandName != packet.m_commandName))
            {
                return false;
            }

            return true;
        }

        public override int GetHashCode()
        {
            return m_commandCode.GetHashCode() ^ m_commandName.GetHashCode();
        }
    }
}

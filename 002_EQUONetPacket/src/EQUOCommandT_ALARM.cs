/*
 * Represents the buzzer command with code 0x8112, which holds one on/off flag. The flag is written
 * as a single argument byte and takes part in equality. Serializing true gives the 15-byte packet
 * AA 55 0B FF 81 12 F0 F0 F0 00 00 00 FF 01 96, which EQUOCommandParserT_ALARM turns back into an
 * equal object.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// ブザー鳴動 を表すコマンドです。
    /// </summary>
    public class EQUOCommandT_ALARM : EQUOCommand
    {
        // EQUOCommandT_ALARM のコマンドコードです。
        public const UInt16 COMMAND_CODE = 0x8112;

        // EQUOCommandT_ALARM のコマンド名です。
        public const String COMMAND_NAME = "T_ALARM";

        //-----------------------------------------------------------------
        // フィールド

        // ブザー
        // true : ON
        // false: OFF
        private bool m_isOn;

        //-----------------------------------------------------------------
        // メソッド

        // 初期化します。
        //
        // isOn = ブザー
        //        true : ON
        //        false: OFF
        public EQUOCommandT_ALARM(bool isOn) :
            base(COMMAND_CODE, COMMAND_NAME)
        {
            m_isOn = isOn;
        }

        // ブザー
        public Boolean IsOn
        {
            get
            {
                return m_isOn;
            }
        }

        // 引数のデータブロックを作成します。
        protected override List<byte> BuildArgBlock()
        {
            List<byte> buf = new List<byte>();

            // The flag is always one byte, 1 or 0, so the data block is always 11 bytes long.
            if (m_isOn)
            {
                buf.Add(1);
            }
            else
            {
                buf.Add(0);
            }

            return buf;
        }

        public override String ToString()
        {
            return String.Format("{0}, IsOn = {1}", base.ToString(), m_isOn);
        }
        
        public override bool Equals(object obj)
        {
            EQUOCommandT_ALARM command = obj as EQUOCommandT_ALARM;
            if (command == null)
            {
                return false;
            }

            // Equality needs the same flag, and also the same command code and name as checked by
            // EQUOPacket.Equals.
            if ((m_isOn != command.m_isOn) || (base.Equals(obj) == false))
            {
                return false;
            }

            return true;
        }

        public override int GetHashCode()
        {
            // Combines the same fields that Equals compares, so equal commands get equal hash
            // codes.
            return m_isOn.GetHashCode() ^ base.GetHashCode();
        }
    }
}

/*
 * Turns a received command packet, given as hex text or as bytes, back into a command object.
 * Parse checks the minimum length and the fixed bytes that EQUOCommand.BuildDataBlock writes, then
 * reads the big-endian command code at offsets 4 and 5. It passes the whole array to the parser
 * registered for that code in a static table. Each subclass's ParseImpl checks any exact length it
 * needs and reads its arguments from offset 13 on. The table holds one shared instance per code,
 * so ParseImpl must not keep state between calls.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOCommandを解析するクラスの抽象基底クラスです。
    /// </summary>
    public abstract class EQUOCommandParser
    {
        //-----------------------------------------------------------------
        // フィールド

        // 最小のデータ長です。
        //
        // SOH
        // STX
        // 512-0
        // DATA_SIZE
        // 255
        // [commandCode]
        // 0xF0, 0xF0, 0xF0
        // 0x00
        // 0x00
        // 0x00
        // 0xFF
        // CRC
        const int MIN_DATA_LENGTH = 14;

        // ディスパッチ情報を格納するテーブルです。
        private static Dictionary<UInt16, EQUOCommandParser> m_table;

        //-----------------------------------------------------------------
        // メソッド

        // 継承元での仕様を実装します。
        public abstract EQUOCommand ParseImpl(byte[] data);

        // 静的イニシャライザです。
        static EQUOCommandParser()
        {
            // ディスパッチ情報を格納するテーブルの作成
            m_table = new Dictionary<UInt16, EQUOCommandParser>();
            // Keys must be unique: Dictionary.Add throws on a repeated key, which makes the type
            // initializer fail and every later use of this class throw
            // TypeInitializationException.
            m_table.Add(0x6012, new EQUOCommandParserC_CLRALM());
            m_table.Add(0x6013, new EQUOCommandParserC_CLRERR());
            m_table.Add(EQUOCommandC_INIT.COMMAND_CODE, new EQUOCommandParserC_INIT());
            m_table.Add(0x6002, new EQUOCommandParserC_OUTREC());
            m_table.Add(0x6010, new EQUOCommandParserC_RESET());
            m_table.Add(0x6000, new EQUOCommandParserC_STARTREC());
            m_table.Add(EQUOCommandC_STOPREC.COMMAND_CODE, new EQUOCommandParserC_STOPREC());
            m_table.Add(0x6020, new EQUOCommandParserC_UPDATE());
            m_table.Add(0x5100, new EQUOCommandParserN_REQ());
            m_table.Add(0x1020, new EQUOCommandParserS_MODE());
            m_table.Add(0x1010, new EQUOCommandParserS_R());
            m_table.Add(0x1000, new EQUOCommandParserS_RS());
            m_table.Add(0x1013, new EQUOCommandParserS_RTCR());
            m_table.Add(0x1014, new EQUOCommandParserS_RTCW());
            m_table.Add(0x8004, new EQUOCommandParserS_VER());
            m_table.Add(0x1011, new EQUOCommandParserS_W());
            m_table.Add(EQUOCommandT_ALARM.COMMAND_CODE, new EQUOCommandParserT_ALARM());
            m_table.Add(0x8110, new EQUOCommandParserT_DISP());
            m_table.Add(0x8111, new EQUOCommandParserT_KEY());
            m_table.Add(0x8115, new EQUOCommandParserT_POWER());
            m_table.Add(0x8114, new EQUOCommandParserT_SD());
            m_table.Add(0x8113, new EQUOCommandParserT_SENSOR());
            m_table.Add(0x8116, new EQUOCommandParserT_SLEEP());
        }

        // 文字列を解析します。
        public static EQUOCommand Parse(String str)
        {
            if (str == null)
            {
                throw new ArgumentNullException("str");
            }

            // バイト配列に変換
            byte[] data = EQUONetUtil.StringToByteArray(str);

            // Text input must be uppercase hex of even length, two characters per byte, so the
            // shortest text that passes the length check is 28 characters.
            return Parse(data);
        }

        // バイト配列を解析します。
        public static EQUOCommand Parse(byte[] data)
        {
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }

            // 長さが足りない場合は
            if (data.Length < MIN_DATA_LENGTH)
            {
                // Fewer than 14 bytes cannot hold even a command without arguments, and the offset
                // checks below would read past the end.
                throw new FormatException("data length is wrong.");
            }

            // 固定フラグのチェック
            bool isSuccess = true;
            // Only offsets 3 and 6 to 12 are compared; offsets 0 to 2, the command code bytes and
            // the final checksum byte are not examined here.
            if (data[3] != 0xFF)
            {
                isSuccess = false;
            }
            if (data[6] != 0xF0)
            {
                isSuccess = false;
            }
            if (data[7] != 0xF0)
            {
                isSuccess = false;
            }
            if (data[8] != 0xF0)
            {
                isSuccess = false;
            }
            if (data[9] != 0x00)
            {
                isSuccess = false;
            }
            if (data[10] != 0x00)
            {
                isSuccess = false;
            }
            if (data[11] != 0x00)
            {
                isSuccess = false;
            }
            if (data[12] != 0xFF)
            {
                isSuccess = false;
            }
            if (isSuccess == false)
            {
                // Every mismatch is collected first, so a single FormatException is thrown however
                // many fixed bytes differ.
                throw new FormatException("data format error.");
            }

            // ディスパッチ用のコマンドコードの取得
            EQUOCommandParser parser;
            // Example: the bytes 0x81, 0x12 give 0x8112, which selects the T_ALARM parser.
            UInt16 commandCode = (UInt16)((data[4] << 8) + data[5]);
            if (m_table.TryGetValue(commandCode, out parser) == false)
            {
                throw new FormatException(String.Format("undefined command code. [0x{0:X}]", commandCode));
            }

            // The array is passed whole, so subclasses index their arguments by absolute offset in
            // the packet.
            return parser.ParseImpl(data);
        }
    }
}

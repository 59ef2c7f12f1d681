/*
 * Turns a received response packet, given as hex text or as bytes, into a response object. Parse
 * checks the 15-byte minimum and the fixed bytes that EQUOResponce.BuildDataBlock writes, then
 * reads the big-endian command code at offsets 5 and 6. It passes the grammar check code from
 * offset 3 and the result code from offset 13 to the parser registered for that code. The table is
 * built once in the static constructor, holds one shared instance per code, and includes code 0
 * for EQUOResponceGrammerError.
 */
using System;
using System.Collections.Generic;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOResponceを解析するクラスの抽象基底クラスです。
    /// </summary>
    abstract class EQUOResponceParser
    {
        //-----------------------------------------------------------------
        // フィールド

        // 最小のデータ長です。
        //
        // SOH
        // STX
        // 512-0
        // DATA_SIZE
        // [grammerCheckCode]
        // 255
        // [commandCode]
        // 0, 0, 0
        // 0xF0, 0xF0, 0xF0
        // [responceCode]
        // CRC
        const int MIN_DATA_LENGTH = 15;

        // ディスパッチ情報を格納するテーブルです。
        private static Dictionary<UInt16, EQUOResponceParser> m_table;

        //-----------------------------------------------------------------
        // メソッド

        // 継承元での仕様を実装します。
        public abstract EQUOResponce ParseImpl(byte[] data, byte grammerCheckCode, byte responceCode);

        // 静的イニシャライザです。
        static EQUOResponceParser()
        {
            // ディスパッチ情報を格納するテーブルの作成
            m_table = new Dictionary<UInt16, EQUOResponceParser>();
            // Dictionary.Add rejects a repeated key, which would make the type initializer throw
            // and leave this class unusable.
            m_table.Add(0x6012, new EQUOResponceParserC_CLRALM());
            m_table.Add(0x6013, new EQUOResponceParserC_CLRERR());
            m_table.Add(EQUOResponceC_INIT.COMMAND_CODE, new EQUOResponceParserC_INIT());
            m_table.Add(0x6002, new EQUOResponceParserC_OUTREC());
            m_table.Add(0x6010, new EQUOResponceParserC_RESET());
            m_table.Add(0x6000, new EQUOResponceParserC_STARTREC());
            m_table.Add(0x6001, new EQUOResponceParserC_STOPREC());
            m_table.Add(0x6020, new EQUOResponceParserC_UPDATE());
            m_table.Add(0x5100, new EQUOResponceParserN_REQ());
            m_table.Add(0x1020, new EQUOResponceParserS_MODE());
            m_table.Add(0x1010, new EQUOResponceParserS_R());
            m_table.Add(0x1000, new EQUOResponceParserS_RS());
            m_table.Add(0x1013, new EQUOResponceParserS_RTCR());
            m_table.Add(0x1014, new EQUOResponceParserS_RTCW());
            m_table.Add(0x8004, new EQUOResponceParserS_VER());
            m_table.Add(EQUOResponceS_W.COMMAND_CODE, new EQUOResponceParserS_W());
            m_table.Add(0x8112, new EQUOResponceParserT_ALARM());
            m_table.Add(0x8110, new EQUOResponceParserT_DISP());
            m_table.Add(0x8111, new EQUOResponceParserT_KEY());
            m_table.Add(0x8115, new EQUOResponceParserT_POWER());
            m_table.Add(0x8114, new EQUOResponceParserT_SD());
            m_table.Add(0x8113, new EQUOResponceParserT_SENSOR());
            m_table.Add(0x8116, new EQUOResponceParserT_SLEEP());
            // Code 0 sends packets whose two command code bytes are both 0x00 to the parser
            // registered for EQUOResponceGrammerError.
            m_table.Add(EQUOResponceGrammerError.COMMAND_CODE, new EQUORespocneParserGrammerError());
        }

        // 文字列を解析します。
        public static EQUOResponce Parse(String str)
        {
            if (str == null)
            {
                throw new ArgumentNullException("str");
            }

            // バイト配列に変換
            byte[] data = EQUONetUtil.StringToByteArray(str);

            // Hex text must be uppercase and of even length, so at least 30 characters are needed
            // to pass the length check.
            return Parse(data);
        }

        // バイト配列を解析します。
        public static EQUOResponce Parse(byte[] data)
        {
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }

            // 長さが足りない場合は
            if (data.Length < MIN_DATA_LENGTH)
            {
                // Fifteen bytes is a response with no extra data; shorter input would make the
                // offset checks below read past the end.
                throw new FormatException("data length is wrong.");
            }

            // 固定フラグのチェック
            bool isSuccess = true;
            // Offsets 4 and 7 to 12 are compared; the two leading bytes, the length byte, the
            // grammar check byte, offset 13 and the checksum are not checked here.
            if (data[4] != 0xFF)
            {
                isSuccess = false;
            }
            if (data[7] != 0x00)
            {
                isSuccess = false;
            }
            if (data[8] != 0x00)
            {
                isSuccess = false;
            }
            if (data[9] != 0x00)
            {
                isSuccess = false;
            }
            if (data[10] != 0xF0)
            {
                isSuccess = false;
            }
            if (data[11] != 0xF0)
            {
                isSuccess = false;
            }
            if (data[12] != 0xF0)
            {
                isSuccess = false;
            }
            if (isSuccess == false)
            {
                throw new FormatException("data format error.");
            }

            // ディスパッチ用のコマンドコードの取得
            EQUOResponceParser parser;
            // Example: the bytes 0x51, 0x00 give 0x5100, which is handled by
            // EQUOResponceParserN_REQ.
            UInt16 commandCode = (UInt16)((data[5] << 8) + data[6]);
            if (m_table.TryGetValue(commandCode, out parser) == false)
            {
                throw new FormatException(String.Format("undefined command code. [0x{0:X}]", commandCode));
            }

            // 解析用の値の取得
            byte grammerCheckCode = data[3];
            // Offsets 3 and 13 are read only after dispatch succeeds and are passed separately, so
            // subclasses need not read them again.
            byte responceCode = data[13];

            return parser.ParseImpl(data, grammerCheckCode, responceCode);
        }
    }
}

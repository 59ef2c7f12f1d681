/*
 * Converts packet bytes to and from text with two uppercase hex digits per byte, and computes the
 * one-byte XOR checksum that EQUOPacket appends. The two lookup tables are built once in the
 * static constructor and are only read after that. ByteArrayToString and StringToByteArray undo
 * each other: the bytes 0x0A, 0xFF become "0AFF" and convert back to the same bytes. All three
 * CalcCRC overloads XOR every byte in range, starting from zero, so empty input gives 0x00.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EQUO.Net
{
    /// <summary>
    /// EQUOのネットワーク処理のユーティリティです。
    /// </summary>
    public static class EQUONetUtil
    {
        //-----------------------------------------------------------------
        // フィールド

        // 16進表現を格納してするDictionaryです。
        private static readonly Dictionary<byte, char> HEX2CHAR;

        // 16進文字列からバイトに変換するためのDictionaryです。
        private static readonly Dictionary<char, byte> CHAR2HEX;

        //-----------------------------------------------------------------
        // メソッド

        // 静的イニシャライザです。
        static EQUONetUtil()
        {
            // テーブルの作成
            HEX2CHAR = new Dictionary<byte, char>();
            // Keys are the sixteen nibble values 0x0 to 0xF, so every result of shifting or
            // masking a byte has an entry; the letters are uppercase.
            HEX2CHAR.Add(0x0, '0');
            HEX2CHAR.Add(0x1, '1');
            HEX2CHAR.Add(0x2, '2');
            HEX2CHAR.Add(0x3, '3');
            HEX2CHAR.Add(0x4, '4');
            HEX2CHAR.Add(0x5, '5');
            HEX2CHAR.Add(0x6, '6');
            HEX2CHAR.Add(0x7, '7');
            HEX2CHAR.Add(0x8, '8');
            HEX2CHAR.Add(0x9, '9');
            HEX2CHAR.Add(0xA, 'A');
            HEX2CHAR.Add(0xB, 'B');
            HEX2CHAR.Add(0xC, 'C');
            HEX2CHAR.Add(0xD, 'D');
            HEX2CHAR.Add(0xE, 'E');
            HEX2CHAR.Add(0xF, 'F');

            // Only uppercase letters are keys, so text such as "0a" fails in StringToByteArray
            // with a FormatException.
            CHAR2HEX = new Dictionary<char, byte>();
            CHAR2HEX.Add('0', 0x0);
            CHAR2HEX.Add('1', 0x1);
            CHAR2HEX.Add('2', 0x2);
            CHAR2HEX.Add('3', 0x3);
            CHAR2HEX.Add('4', 0x4);
            CHAR2HEX.Add('5', 0x5);
            CHAR2HEX.Add('6', 0x6);
            CHAR2HEX.Add('7', 0x7);
            CHAR2HEX.Add('8', 0x8);
            CHAR2HEX.Add('9', 0x9);
            CHAR2HEX.Add('A', 0xA);
            CHAR2HEX.Add('B', 0xB);
            CHAR2HEX.Add('C', 0xC);
            CHAR2HEX.Add('D', 0xD);
            CHAR2HEX.Add('E', 0xE);
            CHAR2HEX.Add('F', 0xF);
        }
        
        // バイト列を文字列に変換します。
        public static String ByteArrayToString(byte[] byteArray)
        {
            // A null array throws, while an empty array is allowed and gives an empty string.
            if (byteArray == null)
            {
                throw new ArgumentNullException("byteArray");
            }

            StringBuilder buf = new StringBuilder();

            // Each byte is written as its high nibble and then its low nibble, so 0xAB gives "AB"
            // and the text is always twice the array length.
            foreach (byte b in byteArray)
            {
                // 面倒なので、2桁ずつ
                buf.Append(HEX2CHAR[(byte)(b >> 4)]);
                // The mask keeps the low four bits, e.g. 0xAB & 0xF = 0xB, which maps to 'B'.
                buf.Append(HEX2CHAR[(byte)(b & 0xF)]);
            }

            return buf.ToString();
        }
        
        // 文字列をバイト列に変換します。
        public static byte[] StringToByteArray(String str)
        {
            if (str == null)
            {
                throw new ArgumentNullException("str");
            }

            // 長さを検査
            if (str.Length % 2 != 0)
            {
                // Text of odd length cannot form whole bytes, so "ABC" is rejected before any
                // character is looked up.
                throw new FormatException();
            }

            // 格納用のバッファ
            byte[] buf = new byte[str.Length / 2];
            // Byte i comes from characters 2i and 2i+1, and the first of them is the high nibble:
            // "3F" gives (3 << 4) + 15 = 0x3F.
            for (int i = 0; i < buf.Length; ++i)
            {
                // 1文字ずつ処理するのが面倒なので、2文字のペアで処理する。

                // 上位4ビット
                byte upper;
                if (CHAR2HEX.TryGetValue(str[i * 2 + 0], out upper) == false)
                {
                    // Any character outside 0-9 and A-F, including spaces and lowercase letters,
                    // stops the whole conversion.
                    throw new FormatException();
                }

                byte lower;
                if (CHAR2HEX.TryGetValue(str[i * 2 + 1], out lower) == false)
                {
                    throw new FormatException();
                }

                // ビットシフト
                buf[i] = (byte)((upper << 4) + lower);
            }

            return buf;
        }

        // チェックサムを算出します。
        public static byte CalcCRC(List<byte> data)
        {
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }

            // 初期化
            byte wkCRC = 0x00;

            // XORをとっていく
            foreach (byte b in data)
            {
                // XOR does not depend on order and cancels equal bytes, e.g. 0x01 ^ 0x02 ^ 0x03 =
                // 0x00.
                wkCRC ^= b;
            }

            return wkCRC;
        }
        
        // チェックサムを算出します。
        public static byte CalcCRC(byte[] data)
        {
            // After this check the whole array is passed as the range 0 to Length-1; for an empty
            // array that range is 0 to -1, the loop never runs and 0x00 is returned.
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }

            // 先頭から末尾まで
            return CalcCRC(data, 0, data.Length - 1);
        }

        // 指定されたインデックスまでに対し、チェックサムを算出します。
        public static byte CalcCRC(byte[] data, int startIndex, int endIndex)
        {
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }

            // 初期化
            byte wkCRC = 0x00;

            // 指定された範囲内だけXORをとっていく
            for (int i = startIndex; i <= endIndex; ++i)
            {
                // endIndex is inclusive; an index outside the array throws
                // IndexOutOfRangeException, and a startIndex above endIndex returns 0x00 without
                // reading anything.
                wkCRC ^= data[i];
            }

            return wkCRC;
        }
    }
}

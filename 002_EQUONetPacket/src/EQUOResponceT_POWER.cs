/*
 * Holds the 0x8115 reply: a power-type byte and a two-byte battery voltage in 10 mV units.
 * EQUOResponceParserT_POWER builds it from a received block. BuildResponceDataBlock writes the
 * type and then the voltage, high byte first. With the two-argument constructor both fields stay 0
 * for replies that carry no data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace EQUO.Net.Packet
{
    /// <summary>
    /// EQUOコマンド応答(T-POWER(0x8115)コマンド応答)送信パケットクラス
    /// </summary>
    public class EQUOResponceT_POWER
        : EQUOResponce
    {
        /// <summary>
        /// コマンドコード
        /// </summary>
        public const ushort COMMAND_CODE = 0x8115;
        /// <summary>
        /// コマンド名
        /// </summary>
        public const string COMMAND_NAME = "T_POWER";
        
        /// <summary>
        /// Neither field is set by the two-argument constructor, so both default to 0 there.
        /// </summary>
        private byte m_powerType;
        private ushort m_batteryVoltage;

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        /// <param name="powerType">電源種類</param>
        /// <param name="batteryVoltage">バッテリ電圧</param>
        public EQUOResponceT_POWER(byte grammerCheckCode, byte responceCode, byte powerType, ushort batteryVoltage)
            : base(COMMAND_CODE, COMMAND_NAME, grammerCheckCode, responceCode)
        {
            m_powerType = powerType;
            m_batteryVoltage = batteryVoltage;
        }

        /// <summary>
        /// EQUOコマンドレスポンスを生成する
        /// 文法エラー時およびエラー応答時のデータ部不要コマンドに使用
        /// </summary>
        /// <param name="grammerCheckCode">操作ルールチェックコード</param>
        /// <param name="responceCode">EQUOコマンド実行結果</param>
        public EQUOResponceT_POWER(byte grammerCheckCode, byte responceCode)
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
            // バッテリ電圧（共通部）：分解能 10mV バッテリの電圧に分圧抵抗比の逆数を乗算した電圧をセットする。
            byte[] batteryVoltageBytes = BitConverter.GetBytes(m_batteryVoltage);
            // Reversing the host-order bytes puts the high byte first on a little-endian host. For
            // example, 1200 becomes 0x04 0xB0, matching how the parser joins them back.
            Array.Reverse(batteryVoltageBytes);

            List<byte> dataBlock = new List<byte>();
            // Three bytes in total: the type, then the two voltage bytes.
            dataBlock.Add(m_powerType);
            dataBlock.AddRange(batteryVoltageBytes);
            return dataBlock;
        }

        /// <summary>
        /// 電源種類を取得する
        /// </summary>
        public byte PowerType
        {
            get { return m_powerType; }
        }

        /// <summary>
        /// バッテリ電圧（共通部）：分解能 10mV
        /// バッテリの電圧に分圧抵抗比の逆数を乗算した電圧を取得する。
        /// </summary>
        public ushort BatteryVoltage
        {
            // The raw count in 10 mV units. For example, 1200 means 12.00 V, and ToString prints
            // it as 0x04B0.
            get { return m_batteryVoltage; }
        }

        /// <summary>
        /// 文字列を取得する
        /// </summary>
        /// <returns>文字列</returns>
        public override string ToString()
        {
            return string.Format("{0}, PowerType = 0x{1:X2}, BatteryVoltage = 0x{2:X4}",
                base.ToString(), m_powerType, m_batteryVoltage);
        }

        /// <summary>
        /// 等価かどうかを判別する．
        /// </summary>
        /// <param name="obj">判別対象オブジェクト</param>
        /// <returns>等価であればtrue．等価でなければfalse．</returns>
        public override bool Equals(object obj)
        {
            EQUOResponceT_POWER target = obj as EQUOResponceT_POWER;
            if (target == null) return false;

            // The power type and voltage must both match before the base comparison is checked.
            if ((this.m_powerType != target.m_powerType) ||
                (this.m_batteryVoltage != target.m_batteryVoltage) ||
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
            // XORs both payload fields with the base hash, to match the fields compared in Equals.
            return m_powerType.GetHashCode() ^ m_batteryVoltage.GetHashCode() ^ base.GetHashCode();
        }
    }
}

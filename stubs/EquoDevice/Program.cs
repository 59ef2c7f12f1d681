// Stand-in for the measuring devices (THX21, DPX21, KMX21, CTX21) that the tools reach over TCP
// (port 2323) with the EQUO protocol: one process plays one device on the address given.
//   EquoDevice.exe [--ip 127.0.0.1] [--port 2323] [--model DPX21|0x61] [--serial 20240001]
//                  [--alarm 1] [--error 0x1100]
// Commands are parsed and replies built with 002's own classes (EQUOCommandParser, EQUOResponce*).
// It also answers ES Master's (003) node requests in the same frames: child count 0x7001, child
// info 0x7002, child offset 0x7003 and the measurement 0x5100 addressed to the device. A KMX21 is a
// parent whose children (as many as its parameter 2, power sensors with Did 98, Sid 1..n) measure
// too; a device's values are a slow wave (one minute) around a level per model and channel.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using EQUO.Net;
using EQUO.Net.Packet;

namespace EquoDevice
{
    public class Device
    {
        // Status values of S_RS: 0 MONITOR, 1 REC, 3 SETTING_COM, 4 FTP, 6 KM_SETTINGS (a KMX21's setting mode).
        const byte MONITOR = 0, REC = 1, SETTING_COM = 3, FTP = 4, KM_SETTINGS = 6, ERROR = 7;

        readonly object m_lock = new object();
        readonly byte m_model;
        readonly string m_serial;
        readonly Dictionary<byte, int> m_params;
        byte m_status = MONITOR;
        ushort m_errorCode;
        byte m_alarm;
        int m_dataCount;
        DateTime m_recStart;
        TimeSpan m_clockOffset = TimeSpan.Zero;

        public Device(byte model, string serial, byte alarm, ushort errorCode)
        {
            m_model = model;
            m_serial = serial;
            m_alarm = alarm;
            m_errorCode = errorCode;
            if (errorCode != 0) m_status = ERROR;
            m_params = DefaultParams(model);
        }

        // Values valid for each model's parameter table (raw device units, before the scale factor).
        static Dictionary<byte, int> DefaultParams(byte model)
        {
            int[] p;
            switch (model)
            {
                case 0x60: // THX21: modes, cycle 3, alarm1 30.0/0.0, alarm2 80.0/20.0
                    p = new[] { 2, 0, 3, 0, 4, 0, 5, 3, 6, 0, 7, 300, 8, 0, 9, 800, 10, 200 }; break;
                case 0x61: // DPX21: alarm1 30.0/-10.0
                    p = new[] { 2, 0, 3, 0, 4, 0, 5, 0, 6, 0, 7, 300, 8, -100 }; break;
                case 0x62: // KMX21: 2 sensors, cycle 1 (at most 2 sensors), alarm 1000, CO2 0.555, unit offset 1
                    p = new[] { 1, 0, 2, 2, 3, 1, 4, 0, 5, 1000, 6, 555, 7, 0, 8, 1, 9, 0 }; break;
                default:   // CTX21: circuit/channels/range 1-based, 200.0 V, PF 1.00, 100 A, 09:00-17:00
                    p = new[] { 2, 0, 3, 0, 4, 0, 5, 1, 6, 0, 7, 1, 8, 2000, 9, 100, 0x0A, 0, 0x0B, 100, 0x0C, 10,
                                0x0D, 1, 0x0E, 555, 0x0F, 0, 0x14, 100000, 0x15, 0, 0x16, 9 << 8, 0x17, 0,
                                0x18, 17 << 8, 0x19, 60, 0x1D, 0 }; break;
            }
            Dictionary<byte, int> d = new Dictionary<byte, int>();
            for (int i = 0; i < p.Length; i += 2) d[(byte)p[i]] = p[i + 1];
            return d;
        }

        // Data count grows by one record a minute while recording.
        ushort DataCount()
        {
            int n = m_dataCount;
            if (m_status == REC) n += (int)(DateTime.Now - m_recStart).TotalMinutes;
            return (ushort)Math.Min(n, ushort.MaxValue);
        }

        void SetStatus(byte status)
        {
            m_dataCount = DataCount();
            if (status == REC && m_status != REC) m_recStart = DateTime.Now;
            m_status = status;
        }

        public EQUOResponce Answer(EQUOCommand cmd)
        {
            lock (m_lock)
            {
                if (cmd is EQUOCommandS_VER) return new EQUOResponceS_VER(0, 0, m_model, 1, 0, 0, m_serial);
                if (cmd is EQUOCommandS_RS)
                    return new EQUOResponceS_RS(0, 0, m_errorCode, m_status, DataCount(), 1, m_alarm);
                if (cmd is EQUOCommandS_RTCR)
                {
                    DateTime t = DateTime.Now + m_clockOffset;
                    return new EQUOResponceS_RTCR(0, 0, t.AddTicks(-(t.Ticks % TimeSpan.TicksPerSecond)));
                }
                if (cmd is EQUOCommandS_RTCW)
                {
                    m_clockOffset = ((EQUOCommandS_RTCW)cmd).Time - DateTime.Now;
                    return new EQUOResponceS_RTCW(0, 0);
                }
                if (cmd is EQUOCommandS_R)
                {
                    int v;
                    m_params.TryGetValue(((EQUOCommandS_R)cmd).ParamNo, out v);
                    byte[] data = BitConverter.GetBytes(v);
                    Array.Reverse(data);
                    return new EQUOResponceS_R(0, 0, data);
                }
                if (cmd is EQUOCommandS_W)
                {
                    EQUOCommandS_W w = (EQUOCommandS_W)cmd;
                    byte[] data = (byte[])w.Data.Clone();
                    Array.Reverse(data);
                    m_params[w.ParamNo] = BitConverter.ToInt32(data, 0);
                    return new EQUOResponceS_W(0, 0);
                }
                if (cmd is EQUOCommandS_MODE)
                {
                    byte mode = ((EQUOCommandS_MODE)cmd).Mode;
                    SetStatus(mode == 1 ? (m_model == 0x62 ? KM_SETTINGS : SETTING_COM) : mode == 2 ? FTP : MONITOR);
                    return new EQUOResponceS_MODE(0, 0);
                }
                if (cmd is EQUOCommandC_STARTREC)
                {
                    SetStatus(REC);
                    m_dataCount = 0;   // a new recording erases the recorded data
                    return new EQUOResponceC_STARTREC(0, 0);
                }
                if (cmd is EQUOCommandC_STOPREC)
                {
                    SetStatus(MONITOR);
                    return new EQUOResponceC_STOPREC(0, 0);
                }
                if (cmd is EQUOCommandC_CLRALM) { m_alarm = 0; return new EQUOResponceC_CLRALM(0, 0); }
                if (cmd is EQUOCommandC_CLRERR)
                {
                    m_errorCode = 0;
                    if (m_status == ERROR) SetStatus(MONITOR);
                    return new EQUOResponceC_CLRERR(0, 0);
                }
                if (cmd is EQUOCommandC_RESET)
                {
                    // A restart leaves setting mode; recording stops.
                    if (m_status != ERROR) SetStatus(MONITOR);
                    return new EQUOResponceC_RESET(0, 0);
                }
                if (cmd is EQUOCommandC_OUTREC) return new EQUOResponceC_OUTREC(0, 0);
                // The commands no tool sends are refused as a grammar error.
                return new EQUOResponceGrammerError(1, 0);
            }
        }

        // ES Master's node requests; null for the others (0x5100 to F0 F0 F0 is 002's N_REQ, which no tool sends).
        string AnswerNode(byte[] d)
        {
            int code = d.Length < 14 ? 0 : d[4] << 8 | d[5];
            if (code == 0x5100 && d[7] == 0xF0) return null;
            lock (m_lock)
            {
                int children = m_model == 0x62 ? m_params[2] : 0;
                switch (code)
                {
                    case 0x7001: return Frame(code, new[] { (byte)children }, 12);
                    case 0x7002: return Frame(code, new[] { m_model, d[13] }, 13);   // node n: Sid n
                    case 0x7003: return Frame(code, new byte[] { 1 }, 12);           // nodes count from 1
                    case 0x5100:
                        // Block count, then one 32-byte block per node, the parent (Sid 0) first.
                        byte[] data = new byte[1 + 32 * (children + 1)];
                        data[0] = (byte)(children + 1);
                        for (int n = 0; n <= children; n++) Block(data, 1 + 32 * n, n);
                        return Frame(code, data, (byte)(0x80 | (children + 1)));
                }
            }
            return null;
        }

        // Did, Sid, alarm 1 bit | value count, decimals 1 << 4 | device error, 4-byte values, RSSI.
        void Block(byte[] data, int off, int node)
        {
            int count = m_model == 0x60 ? 2 : m_model == 0x63 ? Math.Max(1, Math.Min(3, m_params[7])) : 1;
            data[off] = m_model;
            data[off + 1] = (byte)node;
            data[off + 2] = (byte)((m_alarm != 0 ? 0x10 : 0) | count);
            data[off + 3] = (byte)(0x10 | (m_errorCode != 0 ? 1 : 0));
            for (int ch = 0; ch < count; ch++)
            {
                byte[] v = BitConverter.GetBytes(Value(node, ch));
                Array.Reverse(v);
                Array.Copy(v, 0, data, off + 4 + 4 * ch, 4);
            }
            data[off + 24] = (byte)(node == 0 ? 0xFF : 0xC8);
        }

        // In tenths: THX21 23.5 degC and 50.0 %RH, DPX21 12.0 Pa, KMX21 150.0 W, CTX21 10.0 A, +-20%.
        int Value(int node, int ch)
        {
            int level = m_model == 0x60 ? (ch == 0 ? 235 : 500) : m_model == 0x62 ? 1500 : m_model == 0x63 ? 100 : 120;
            double phase = DateTime.Now.TimeOfDay.TotalSeconds / 60 * 2 * Math.PI + node + ch;
            return (int)Math.Round(level * (1 + 0.2 * Math.Sin(phase)));
        }

        static string Frame(int code, byte[] data, byte size)
        {
            List<byte> f = new List<byte> { 0xAA, 0x55, size, 0, 0xFF, (byte)(code >> 8), (byte)code, 0, 0, 0, 0xF0, 0xF0, 0xF0, 0 };
            f.AddRange(data);
            f.Add(EQUONetUtil.CalcCRC(f));
            return EQUONetUtil.ByteArrayToString(f.ToArray());
        }

        // Answers one connection: one reply line per command line, until the peer closes.
        public void Serve(TcpClient client)
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                StreamReader reader = new StreamReader(stream, Encoding.ASCII);
                string line;
                while ((line = ReadLine(reader)) != null)
                {
                    line = line.Trim();
                    if (line.Length == 0) continue;
                    string res;
                    try
                    {
                        byte[] data = EQUONetUtil.StringToByteArray(line);
                        res = AnswerNode(data) ?? Answer(EQUOCommandParser.Parse(data)).ToStringData();
                    }
                    catch (FormatException)
                    {
                        res = new EQUOResponceGrammerError(1, 0).ToStringData();
                    }
                    byte[] reply = Encoding.ASCII.GetBytes(res + "\r\n");
                    stream.Write(reply, 0, reply.Length);
                }
            }
        }

        static string ReadLine(StreamReader reader)
        {
            try { return reader.ReadLine(); }
            catch (IOException) { return null; }
        }

        // Listens on ip:port and serves every connection on its own thread; blocks until the
        // listener is stopped.
        public void Run(TcpListener listener)
        {
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch (SocketException) { return; }
                catch (ObjectDisposedException) { return; }
                Thread t = new Thread(() => { try { Serve(client); } catch (Exception) { } });
                t.IsBackground = true;
                t.Start();
            }
        }
    }

    public static class Program
    {
        static byte ParseModel(string s)
        {
            switch (s.ToUpperInvariant())
            {
                case "THX21": return 0x60;
                case "DPX21": return 0x61;
                case "KMX21": return 0x62;
                case "CTX21": return 0x63;
            }
            if (s.StartsWith("0x", StringComparison.OrdinalIgnoreCase)) s = s.Substring(2);
            return byte.Parse(s, NumberStyles.HexNumber);
        }

        public static int Main(string[] args)
        {
            string ip = "127.0.0.1", serial = "00000001";
            int port = 2323;
            byte model = 0x61, alarm = 0;
            ushort error = 0;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                string v = args[i + 1];
                switch (args[i])
                {
                    case "--ip": ip = v; break;
                    case "--port": port = int.Parse(v); break;
                    case "--model": model = ParseModel(v); break;
                    case "--serial": serial = v; break;
                    case "--alarm": alarm = byte.Parse(v); break;
                    case "--error": error = ushort.Parse(v.StartsWith("0x") ? v.Substring(2) : v, NumberStyles.HexNumber); break;
                    default: Console.Error.WriteLine("unknown option " + args[i]); return 2;
                }
            }
            TcpListener listener = new TcpListener(IPAddress.Parse(ip), port);
            listener.Start();
            Console.WriteLine("listening {0}:{1}", ip, port);
            Console.Out.Flush();
            new Device(model, serial, alarm, error).Run(listener);
            return 0;
        }
    }
}

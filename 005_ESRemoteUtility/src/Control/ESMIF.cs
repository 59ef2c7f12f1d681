/*
 * Starts a helper process with its command port on the command line, then talks to it over
 * loopback TCP using one-line text commands. The calls go in order: StartESM, then Connect (which
 * fails until the process is listening), then SendCommand as often as needed, then Close. Connect
 * sets the shared m_client and m_stream, and Close clears them. Each command goes out as ASCII
 * plus CRLF, and the reply is read byte by byte up to CRLF.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using ESRemoteUtility.Properties;

namespace ESRemoteUtility.Control
{
    /// <summary>
    /// ES Master（本ツール専用のもの）とのインタフェース。
    /// ES Masterを起動し、そのコマンドサーバ（同じPC上のTCPポート）へ1行のテキストコマンドを送って1行の応答を受け取る。
    /// </summary>
    public class ESMIF
    {
        /// <summary>
        /// Loopback port used both in the process's command-line argument and for the TCP
        /// connection.
        /// </summary>
        private readonly int m_port;
        private TcpClient m_client;
        private NetworkStream m_stream;

        /// <param name="port">ES Masterのコマンドポート番号。</param>
        public ESMIF(int port)
        {
            m_port = port;
        }

        /// <summary>
        /// ES Masterをコマンドポート指定付きで起動する。
        /// </summary>
        /// <param name="exePath">ES Masterの実行形式ファイル。</param>
        /// <returns>起動したES Masterのプロセス。</returns>
        public Process StartESM(string exePath)
        {
            try
            {
                // The argument is the port number appended to the ESM_CMDLINE_PORT prefix; for
                // port 5000 it is that prefix followed by "5000".
                ProcessStartInfo info = new ProcessStartInfo(exePath, MainForm.ESM_CMDLINE_PORT + m_port);
                info.UseShellExecute = false;
                info.WorkingDirectory = Path.GetDirectoryName(exePath);
                return Process.Start(info);
            }
            catch (Exception)
            {
                throw new Exception(Resources.EXC_ESMIF_START_ESM_ERR);
            }
        }

        /// <summary>
        /// コマンドポートへ接続する。ES Masterがまだ待ち受けていなければ例外になる。
        /// </summary>
        public void Connect(int timeout)
        {
            // Closing first drops any earlier client, so Connect can be called repeatedly while
            // waiting for the process to listen.
            Close();
            m_client = new TcpClient();
            IAsyncResult ar = m_client.BeginConnect(IPAddress.Loopback, m_port, null, null);
            // Waits at most timeout milliseconds. A refused connection also lands here because
            // Connected stays false, and both cases raise a TimedOut SocketException.
            if (!ar.AsyncWaitHandle.WaitOne(timeout) || !m_client.Connected)
            {
                Close();
                throw new SocketException((int)SocketError.TimedOut);
            }
            m_client.EndConnect(ar);
            m_stream = m_client.GetStream();
        }

        /// <summary>
        /// コマンドを送り、CRLFで終わる応答1行を返す（CRLFは除く）。
        /// 応答がなければ retry 回まで送り直し、それでもなければ例外。
        /// </summary>
        public string SendCommand(string command, int timeout, int retry)
        {
            // A retry count of zero or less sends nothing and goes straight to the exception
            // below.
            for (int i = 0; i < retry; i++)
            {
                try
                {
                    byte[] cmd = Encoding.ASCII.GetBytes(command + "\r\n");
                    m_stream.Write(cmd, 0, cmd.Length);
                    m_stream.ReadTimeout = timeout;
                    // A fresh buffer per attempt discards any partial reply left by an attempt
                    // that timed out.
                    MemoryStream line = new MemoryStream();
                    int b, last = -1;
                    while ((b = m_stream.ReadByte()) >= 0)
                    {
                        if (last == '\r' && b == '\n')
                        {
                            // The buffer still ends with '\r', so length minus one strips it, and
                            // a bare CRLF reply gives an empty string. Decoding uses the system
                            // default code page, not ASCII.
                            return Encoding.Default.GetString(line.ToArray(), 0, (int)line.Length - 1);
                        }
                        line.WriteByte((byte)b);
                        last = b;
                    }
                    break;      // ES Master closed the connection: the command was refused
                }
                catch (IOException)
                {
                    // 応答待ちタイムアウト：送り直す
                }
            }
            throw new Exception(Resources.EXC_ESMIF_SEND_CMD_ERR);
        }

        /// <summary>
        /// 接続を閉じる（ES Masterは1クライアントずつ応答するので、使い終わったら閉じる）。
        /// </summary>
        public void Close()
        {
            // The null check makes Close do nothing when called again or before Connect.
            if (m_client != null)
            {
                m_client.Close();
                m_client = null;
                m_stream = null;
            }
        }
    }
}

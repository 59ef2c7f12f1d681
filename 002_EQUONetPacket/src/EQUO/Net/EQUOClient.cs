/*
 * Keeps one TCP connection to a device at a fixed host and port and exchanges command and response
 * lines with it, each line ended by CR LF. Connect and Disconnect create and tear down the
 * TcpClient and its NetworkStream under a shared lock. ClearBuffer, SendCommand and RecvResponce
 * all work on that one stream and rely on a Connect that succeeded. ExecuteCommand is the usual
 * path: it drops bytes left on the stream, writes the command's ASCII text plus CR LF, then reads
 * until CR LF and gives the text to EQUOResponceParser.Parse. Timeouts are in milliseconds, and -1
 * means wait without limit.
 */
using System;
using System.Linq;
using System.Text;

using System.Net.Sockets;
using System.IO;

using EQUO.Net.Packet;

namespace EQUO.Net
{
    /// <summary>
    /// TCP/IP通信におけるEQUOコマンド送受信のクライアント機能を提供する
    /// </summary>
    public class EQUOClient
    {
        /// <summary>
        /// 受信バッファサイズ
        /// </summary>
        private const int RECV_BUFFER_SIZE = 512;

        /// <summary>
        /// データ部デリミタ
        /// </summary>
        private readonly static byte[] DELIMITER = new byte[2] { 0x0D, 0x0A };

        /// <summary>
        /// 接続先ホスト名またはIPアドレスのプロパティ
        /// </summary>
        private string m_host;
        /// <summary>
        /// 接続先ポートのプロパティ
        /// </summary>
        private int m_port;

        /// <summary>
        /// TCPクライアント
        /// </summary>
        private TcpClient m_client;
        /// <summary>
        /// ネットワークストリーム
        /// </summary>
        private NetworkStream m_netStream;

        /// <summary>
        /// コネクション操作専用オブジェクト
        /// </summary>
        private object m_connectLockObj = new object();

        /// <summary>
        /// 指定サーバー指定ポートに接続するクライアントを初期化する
        /// </summary>
        /// <param name="host">ホスト名またはIPアドレス</param>
        /// <param name="port">ポート番号</param>
        public EQUOClient(string host, int port)
        {
            m_host = host;
            m_port = port;
        }

        /// <summary>
        /// 接続先ホスト名またはIPアドレスを取得する
        /// </summary>
        public string Host
        {
            get { return m_host; }
        }

        /// <summary>
        /// 接続先ポートを取得する
        /// </summary>
        public int Port
        {
            get { return m_port; }
        }

        /// <summary>
        /// 通信先への接続状態を取得する
        /// </summary>
        public bool Connected
        {
            get
            {
                // Before the first Connect, and after a timed-out Connect or a Disconnect,
                // m_client is null, so this reads false rather than throwing.
                if (m_client == null) return false;

                return m_client.Connected;
            }
        }

        /// <summary>
        /// 指定されたホスト名またはIPアドレスとポートにTCP/IP通信で接続する
        /// </summary>
        public void Connect()
        {
            // With -1, WaitOne waits without limit, so this overload returns only when the connect
            // attempt completes, or throws if it fails.
            Connect(-1);
        }

        /// <summary>
        /// 指定されたホスト名またはIPアドレスとポートにTCP/IP通信で接続する
        /// </summary>
        /// <param name="msecTimeout">タイムアウト[ミリ秒]</param>
        public void Connect(int msecTimeout)
        {
            lock (m_connectLockObj)
            {
                // A live connection is kept as it is, so a second Connect does nothing. A client
                // object that exists but is no longer connected is replaced by a new one.
                if ((m_client != null) && (m_client.Connected)) return;

                m_client = new TcpClient();

                IAsyncResult ar = m_client.BeginConnect(m_host, m_port, null, null);
                
                // WaitOne returns false only when msecTimeout runs out first. On true, EndConnect
                // finishes the attempt and throws if the connection failed; m_client then stays
                // set but reads as not connected.
                if (ar.AsyncWaitHandle.WaitOne(msecTimeout, false))
                {
                    //connect success.
                    m_client.EndConnect(ar);
                    // The stream is taken only after a completed connect, so m_netStream stays
                    // null until a Connect succeeds.
                    m_netStream = m_client.GetStream();
                }
                else
                {
                    //timeout.
                    try
                    {
                        // The client is closed and dropped so that Connected reads false and the
                        // next Connect starts over.
                        m_client.Close();
                        m_client = null;
                    }
                    catch
                    {
                    }

                    throw new TimeoutException(string.Format("{0}:{1} connect timeout.", m_host, m_port));
                }
            }
        }

        /// <summary>
        /// TCP/IPによるデータ通信を終了する
        /// </summary>
        public void Disconnect()
        {
            lock (m_connectLockObj)
            {
                // The stream is closed and cleared even when the client already reports that it is
                // disconnected.
                if (m_netStream != null)
                {
                    m_netStream.Close();
                    m_netStream = null;
                }

                // The client is closed and cleared only while it still reports connected;
                // otherwise m_client is left set, and Connect replaces it later.
                if ((m_client == null) || (!m_client.Connected)) return;

                m_client.Close();
                m_client = null;
            }
        }

        /// <summary>
        /// EQUOコマンドを送信し、EQUO応答を受信する
        /// </summary>
        /// <param name="cmd">EQUOコマンド</param>
        /// <returns>EQUOレスポンス</returns>
        public EQUOResponce ExecuteCommand(EQUOCommand cmd)
        {
            // Fails before anything touches m_netStream, which is null until a Connect succeeds.
            if ((m_client == null) || (!m_client.Connected)) throw new InvalidOperationException("Not connected.");

            // Bytes left from an earlier exchange are dropped first, so that RecvResponce reads
            // the reply to this command and not an older one.
            ClearBuffer();
            SendCommand(cmd);
            EQUOResponce res = RecvResponce();

            return res;
        }

        /// <summary>
        /// 受信バッファをクリアする
        /// </summary>
        /// <remarks>
        /// トランザクションエラーなどが発生するとデータコードの受信にずれが生じるため、<br />
        /// ExecuteCommandメソッドによる送受信の直前に受信バッファをクリアしている。<br />
        /// 可能な限りExecuteCommandメソッドにより通信を行ってください。
        /// </remarks>
        public void ClearBuffer()
        {
            byte[] buffer = new byte[1024];
            int timeout = 5000;
            // Reads only while bytes are already waiting. It returns at once on an idle stream and
            // never waits for new data to arrive.
            while (m_netStream.DataAvailable)
            {
                long oldTicks = DateTime.Now.Ticks;
                m_netStream.ReadTimeout = timeout;
                m_netStream.Read(buffer, 0, buffer.Length);
                // Ticks count 100 ns units, so dividing by 10000 gives milliseconds. For example,
                // a read that takes 30 ms leaves 4970 of the 5000 ms budget for the next read.
                timeout = timeout - (int)((DateTime.Now.Ticks - oldTicks) / 10000);
            }
        }

        /// <summary>
        /// EQUOコマンドを送信する
        /// 本メソッドを使用した場合、RecvResponceメソッドによる受信を行ってください。
        /// </summary>
        /// <param name="cmd">EQUOコマンド</param>
        public void SendCommand(EQUOCommand cmd)
        {
            // -1 sets WriteTimeout to no limit, so the write blocks until the stream accepts all
            // the bytes.
            SendCommand(cmd, -1);
        }

        /// <summary>
        /// EQUOコマンドを送信する
        /// 本メソッドを使用した場合、RecvResponceメソッドによる受信を行ってください。
        /// </summary>
        /// <param name="cmd">EQUOコマンド</param>
        /// <param name="timeout">タイムアウト[ミリ秒]</param>
        public void SendCommand(EQUOCommand cmd, int timeout)
        {
            // パケットをバイト配列に変換し、デリミタを付与
            string tmp = cmd.ToStringData();
            // The command text is sent as ASCII, one byte per character.
            byte[] tmpBytes = Encoding.ASCII.GetBytes(tmp);
            byte[] sendBytes = new byte[tmpBytes.Length + DELIMITER.Length];

            Buffer.BlockCopy(tmpBytes, 0, sendBytes, 0, tmpBytes.Length);
            // CR LF goes right after the text. For example, text "AB" is sent as 41 42 0D 0A.
            Buffer.BlockCopy(DELIMITER, 0, sendBytes, tmpBytes.Length, DELIMITER.Length);

            // EQUOコマンドの送信
            m_netStream.WriteTimeout = timeout;
            // The text and the delimiter go out in a single Write of the joined array.
            m_netStream.Write(sendBytes, 0, sendBytes.Length);
            m_netStream.Flush();
        }

        /// <summary>
        /// EQUO応答を受信する
        /// </summary>
        /// <returns>EQUOレスポンス</returns>
        public EQUOResponce RecvResponce()
        {
            // With -1, each read waits without limit until a full CR LF-ended line arrives.
            return RecvResponce(-1);
        }

        /// <summary>
        /// EQUO応答を受信する
        /// </summary>
        /// <param name="timeout">タイムアウト[ミリ秒]</param>
        /// <returns>EQUOレスポンス</returns>
        public EQUOResponce RecvResponce(int timeout)
        {
            // restTimeout is the part of the total budget that is still left. It shrinks after
            // every byte, so the limit covers the whole response and not each single read.
            int restTimeout = timeout;
            
            byte[] buffer = new byte[1];
            using (MemoryStream recvBuffer = new MemoryStream())
            {
                // The timeout is reset to no limit first, so a finite timeout left from an earlier
                // call does not carry over into the unlimited path.
                m_netStream.ReadTimeout = -1;
                int delimitIndex = 0;
                while (true)
                {
                    int read;
                    if(timeout != -1)
                    {
                        long oldTicks = DateTime.Now.Ticks;
                        m_netStream.ReadTimeout = restTimeout;
                        read = m_netStream.Read(buffer, 0, 1);
                        // For example, with a total of 1000 ms and three bytes that each take 100
                        // ms, the fourth read gets 700 ms. When a read runs past its ReadTimeout,
                        // NetworkStream throws an IOException.
                        restTimeout = restTimeout - (int)((DateTime.Now.Ticks - oldTicks) / 10000);
                    }
                    else
                    {
                        read = m_netStream.Read(buffer, 0, 1);
                    }
                    // No byte means the device closed the connection: end as a timeout does.
                    if (read == 0) throw new IOException("The connection was closed by the device.");

                    // delimitIndex counts how many bytes of CR LF have been matched in a row. The
                    // CR and LF themselves are never stored, so the parsed text holds no
                    // delimiter.
                    if (buffer[0] == DELIMITER[delimitIndex])
                    {
                        //デリミタが検出された場合
                        if (delimitIndex == DELIMITER.Length - 1) break;
                        delimitIndex++;
                        continue;
                    }

                    // A CR that is not followed by LF is data, so it is written back before the
                    // current byte.
                    if (delimitIndex != 0)
                    {
                        //デリミタ途中まで検出後，BUFFERにデリミタと関係がないコードが送られる場合が有る
                        recvBuffer.Write(DELIMITER, 0, delimitIndex);
                    }
                    recvBuffer.WriteByte(buffer[0]);
                    delimitIndex = 0;
                }

                // Only the bytes before CR LF are decoded as ASCII. Bytes above 0x7F become '?'.
                string equoStr = Encoding.ASCII.GetString(recvBuffer.ToArray());
                EQUOResponce res = EQUOResponceParser.Parse(equoStr);
                return res;
            }
        }
    }
}

/*
 * Wraps a request/reply client for a remote device in one blocking method per device command. Each
 * command method follows the same path: it writes an operation message, builds a command packet,
 * logs its text with a send prefix, sends it, and waits for one reply with a command-specific
 * timeout. It then logs the reply and throws ESRemoteException when the reply reports a grammar or
 * response code other than zero. Version and status replies are cached in private fields and
 * served later by the getter methods, so those getters only reflect the most recent GetVersion or
 * GetStatus call. Connect must succeed before any command is sent.
 */
using System;
using System.Text;
using EQUO.Net;
using EQUO.Net.Packet;
using ESRemoteEpcIF.Properties;

namespace ESRemoteEpcIF
{
    public class EPCIfCommand
    {
        /// <summary>
        /// Created once in the constructor and shared by every command method, so all commands
        /// travel over this single connection one request/reply pair at a time.
        /// </summary>
        private EQUOClient m_client;
        public Action<string> MsgLogEvent;
        public Action<string> OperationLogEvent;

        /// <summary>
        /// EPCの日時
        /// </summary>
        private DateTime RecvTimeEPC;
        /// <summary>
        /// PCの日時
        /// </summary>
        private DateTime RecvTimePC;

        /// <summary>
        /// 機種ID
        /// </summary>
        private Int32 m_ModelId;

        /// <summary>
        /// メジャーバージョン
        /// </summary>
        private Int32 m_MajorVersion;

        /// <summary>
        /// マイナーバージョン
        /// </summary>
        private Int32 m_MinorVersion;

        /// <summary>
        /// リリース番号
        /// </summary>
        private Int32 m_ReleaseNo;

        /// <summary>
        /// 製番
        /// </summary>
        private String m_SerialNo;

        /// <summary>
        /// EPCの状態(モード)
        /// </summary>
        private Byte m_Status;

        /// <summary>
        /// SDの状態
        /// </summary>
        private Byte m_SDExists;

        /// <summary>
        /// ALMの状態
        /// </summary>
        private Byte m_AlarmState;

        /// <summary>
        /// エラーコード
        /// </summary>
        private Int32 m_ErrorCode;

        /// <summary>
        /// データ件数
        /// </summary>
        private Int32 m_DataCount;

        /// <summary>
        /// Timeouts in milliseconds. The field initializers are only defaults: the constructor
        /// replaces every one of them with the matching application setting. Most reply waits
        /// default to 5000 ms; the stop-recording and output-record waits default to 600000 ms (ten
        /// minutes).
        /// </summary>
        private int connectTimeoutTime = 500;
        private int s_rtcwTimeout = 5000;
        private int s_rtcrTimeout = 5000;
        private int s_verTimeout = 5000;
        private int c_startrecTimeout = 5000;
        private int c_stoprecTimeout = 600000;
        private int s_rsTimeout = 5000;
        private int s_modeTimeout = 5000;
        private int s_wTimeout = 5000;
        private int s_rTimeout = 5000;
        private int c_outrecTimeout = 600000;
        private int c_resetTimeout = 5000;
        private int c_clralmTimeout = 5000;
        private int c_clrerrTimeout = 5000;
        /// <summary>
        /// Timeout for the send half of every command. Each reply wait uses its own field instead.
        /// </summary>
        private int sendCmdTimeout = 1000;

        /// <summary>
        /// Only creates the client and loads the timeouts; no connection is opened until Connect is
        /// called.
        /// </summary>
        public EPCIfCommand(string host, int port)
        {
            m_client = new EQUOClient(host, port);
            NotifyMsgLog(host + ":" + Convert.ToString(port));
            this.connectTimeoutTime = Properties.Settings.Default.connectTimeoutTime;
            this.s_rtcwTimeout = Properties.Settings.Default.s_rtcwTimeout;
            this.s_rtcrTimeout = Properties.Settings.Default.s_rtcrTimeout;
            this.s_verTimeout = Properties.Settings.Default.s_verTimeout;
            this.c_startrecTimeout = Properties.Settings.Default.c_startrecTimeout;
            this.c_stoprecTimeout = Properties.Settings.Default.c_stoprecTimeout;
            this.s_rsTimeout = Properties.Settings.Default.s_rsTimeout;
            this.s_modeTimeout = Properties.Settings.Default.s_modeTimeout;
            this.s_wTimeout = Properties.Settings.Default.s_wTimeout;
            this.s_rTimeout = Properties.Settings.Default.s_rTimeout;
            this.c_outrecTimeout = Properties.Settings.Default.c_outrecTimeout;
            this.c_resetTimeout = Properties.Settings.Default.c_resetTimeout;
            this.c_clralmTimeout = Properties.Settings.Default.c_clralmTimeout;
            this.c_clrerrTimeout = Properties.Settings.Default.c_clrerrTimeout;

            this.sendCmdTimeout = Properties.Settings.Default.sendCmdTimeout;
        }

        /// <summary>
        /// Blocks for at most connectTimeoutTime milliseconds. Any failure propagates from the
        /// client, so the end message is written only after a successful connect.
        /// </summary>
        public void Connect()
        {
            NotifyMsgLog(Resources.IDS_MSG_CONNECT_START);
            
                m_client.Connect(this.connectTimeoutTime);
            NotifyMsgLog(Resources.IDS_MSG_CONNECT_END);
        }

        /// <summary>
        /// Returns early with a separate message when the client reports it is not connected, so
        /// calling this twice or before Connect does not reach m_client.Disconnect.
        /// </summary>
        public void Disconnect()
        {
            NotifyMsgLog(Resources.IDS_MSG_DISCONNECT_START);
            if (!m_client.Connected)
            {
                NotifyMsgLog(Resources.IDS_MSG_DISCONNECT);
                return;
            }
            m_client.Disconnect();

            NotifyMsgLog(Resources.IDS_MSG_DISCONNECT_END);
        }

        /// <summary>
        /// Sends the PC clock to the device and expects an empty success reply.
        /// </summary>
        public void SetTime()
        {
            NotifyOperationLog(Resources.IDS_MSG_TIME_SET);
            EQUOCommandS_RTCW sendCmd;
            DateTime time = DateTime.Now;

            // Rounds to the nearest second before sending. For example, 10:15:30.600 has 600 ms,
            // so one second is added and 10:15:31.600 is sent; 10:15:30.400 is sent unchanged.
            if (time.Millisecond >= 500)
            {
                time = time.AddSeconds(1);
            }

            sendCmd = new EQUOCommandS_RTCW(time);
            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            // The cast assumes the next reply is the matching response type; any other reply type
            // raises InvalidCastException before the codes are checked.
            EQUOResponceS_RTCW recvCmd = (EQUOResponceS_RTCW)m_client.RecvResponce(this.s_rtcwTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            // A non-zero value in either code counts as failure. The exception text is
            // "ResponceCode,GrammerCheckCode,command label", for example "3,0," followed by the
            // label when only the response code is 3.
            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_SETTIME_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_SETTIME)));
            }
        }

        /// <summary>
        /// Returns the absolute gap in milliseconds between the device clock reported in the reply
        /// and the PC clock at the moment the reply has been handled; it never returns a negative
        /// value.
        /// </summary>
        public long GetTime()
        {
            long time_kan = 0;

            NotifyOperationLog(Resources.IDS_MSG_TIME_GET);
            EQUOCommandS_RTCR sendCmd;
            sendCmd = new EQUOCommandS_RTCR();

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));

            // Used only in the debug log below, so the elapsed time of the request can be compared
            // with the measured gap.
            DateTime start = DateTime.Now;

            m_client.SendCommand(sendCmd, this.sendCmdTimeout);
            EQUOResponceS_RTCR recvCmd = (EQUOResponceS_RTCR)m_client.RecvResponce(this.s_rtcrTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));
            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_GETTIME_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_GETTIME)));
            }

            // Both times are kept in fields, but they are only read by this method.
            this.RecvTimeEPC = recvCmd.Time;
            // The PC time is sampled after the reply has arrived and been logged, so the gap also
            // contains the transfer and logging delay.
            this.RecvTimePC = DateTime.Now;

            // Ticks are 100-nanosecond units, so dividing by 10000 gives milliseconds. For
            // example, a difference of 25,000,000 ticks gives 2500 ms. Integer division drops any
            // fraction of a millisecond.
            time_kan = Math.Abs(RecvTimeEPC.Ticks - RecvTimePC.Ticks) / 10000;
            Util.Logger.ForDebug.Write(Util.LogLevel.Debug, "PC Start1 ", start.Ticks.ToString());
            Util.Logger.ForDebug.Write(Util.LogLevel.Debug, "PC        ", RecvTimePC.Ticks.ToString());
            Util.Logger.ForDebug.Write(Util.LogLevel.Debug, "EPC       ", recvCmd.Time.Ticks.ToString());
              Util.Logger.ForDebug.Write(Util.LogLevel.Debug, "gosa(msec)", time_kan.ToString());


            return time_kan;
        }

        /// <summary>
        /// Stores the model, version numbers and serial number from the reply. The fields are only
        /// overwritten after the codes pass, so a failed call keeps the previous values.
        /// </summary>
        public void GetVersion()
        {
            NotifyOperationLog(Resources.IDS_MSG_VERSION_GET);
            EQUOCommandS_VER sendCmd;
            sendCmd = new EQUOCommandS_VER();
            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceS_VER recvCmd = (EQUOResponceS_VER)m_client.RecvResponce(this.s_verTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_GETVER_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_GETVER)));
            }
            m_ModelId = recvCmd.ModelId;
            m_MajorVersion = recvCmd.MajorVersion;
            m_MinorVersion = recvCmd.MinorVersion;
            m_ReleaseNo = recvCmd.ReleaseNo;
            m_SerialNo = recvCmd.SerialNo;
        }

        /// <summary>
        /// Returns the cached model from the last successful GetVersion; before that call the field
        /// is 0, and 0 is cast to EpcModelId.
        /// </summary>
        public EpcModelId GetModelId()
        {
            return (EpcModelId)m_ModelId;
        }

        /// <summary>
        /// Asks the device to start recording and checks only the reply codes.
        /// </summary>
        public void StartRec()
        {
            NotifyOperationLog(Resources.IDS_MSG_REC_START);
            EQUOCommandC_STARTREC sendCmd;
            sendCmd = new EQUOCommandC_STARTREC();
            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceC_STARTREC recvCmd = (EQUOResponceC_STARTREC)m_client.RecvResponce(this.c_startrecTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_START_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_START)));
            }
        }

        /// <summary>
        /// Same exchange as StartRec, but the reply wait uses c_stoprecTimeout, which defaults to
        /// ten minutes.
        /// </summary>
        public void StopRec()
        {
            NotifyOperationLog(Resources.IDS_MSG_REC_STOP);
            EQUOCommandC_STOPREC sendCmd;
            sendCmd = new EQUOCommandC_STOPREC();
            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceC_STOPREC recvCmd = (EQUOResponceC_STOPREC)m_client.RecvResponce(this.c_stoprecTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_STOP_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_STOP)));
            }
        }

        /// <summary>
        /// Refreshes the five cached status fields read by the getters below. It throws on bad
        /// reply codes before any field changes.
        /// </summary>
        public void GetStatus()
        {
            NotifyOperationLog(Resources.IDS_MSG_STATUS_GET);
            EQUOCommandS_RS sendCmd = new EQUOCommandS_RS();
            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceS_RS recvCmd = (EQUOResponceS_RS)m_client.RecvResponce(this.s_rsTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_GETSTATUS_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_GETSTATUS)));
            }

            // A device error code is only logged. It does not stop the fields from being updated
            // or cause an exception.
            if (recvCmd.ErrorCode != 0)
            {
                NotifyErrorLog(Resources.IDS_MSG_STATUS_GET_ERROR);
            }


            m_Status = recvCmd.Status;
            m_SDExists = recvCmd.SDExists;
            m_AlarmState = recvCmd.AlarmState;
            m_ErrorCode = recvCmd.ErrorCode;
            m_DataCount = recvCmd.DataCount;
            // Writes one operation message per known mode. HARD_CHECK writes nothing, and any byte
            // value outside the listed modes falls to the default error message.
            switch ((EpcModeStatus)recvCmd.Status)
            {
                case EpcModeStatus.MONITOR:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_MONITOR);
                    break;
                case EpcModeStatus.REC:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_REC);
                    break;
                case EpcModeStatus.SETTING_KEY:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_SETTING_KEY);
                    break;
                case EpcModeStatus.SETTING_COM:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_SETTING_COM);
                    break;
                case EpcModeStatus.FTP:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_FTP);
                    break;
                case EpcModeStatus.KM_SETTINGS:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_KM_SETTINGS);
                    break;
                case EpcModeStatus.HARD_CHECK:
                    break;
                default:
                    NotifyOperationLog(Resources.IDS_MSG_STATUS_ERROR);
                    break;
            }
        }


        /// <summary>
        /// Returns the mode byte from the last successful GetStatus cast to EpcModeStatus; it is 0
        /// until GetStatus has run.
        /// </summary>
        public EpcModeStatus GetStatusAct()
        {
            return (EpcModeStatus)m_Status;
        }


        /// <summary>
        /// Cached SD state from the last GetStatus, cast without checking that the byte is a
        /// defined enum value.
        /// </summary>
        public EpcSdStatus GetStatusSD()
        {
            return (EpcSdStatus)m_SDExists;
        }


        /// <summary>
        /// Cached alarm state from the last GetStatus, cast the same way as the SD state.
        /// </summary>
        public EpcAlarmStatus GetStatusAlarm()
        {
            return (EpcAlarmStatus)m_AlarmState;
        }


        /// <summary>
        /// Cached device error code from the last GetStatus; a non-zero value was only logged when
        /// it arrived.
        /// </summary>
        public int GetErrorCode()
        {
            return m_ErrorCode;
        }


        /// <summary>
        /// Cached data count from the last GetStatus.
        /// </summary>
        public int GetDataCount()
        {
            return m_DataCount;
        }

        /// <summary>
        /// The enum is narrowed to a single byte for the packet, so an underlying value above 255
        /// keeps only its low eight bits.
        /// </summary>
        public void SetMode(EpcModeType mode)
        {
            NotifyOperationLog(Resources.IDS_MSG_MODE_SET);
            EQUOCommandS_MODE sendCmd = new EQUOCommandS_MODE((byte)mode);

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceS_MODE recvCmd = (EQUOResponceS_MODE)m_client.RecvResponce(this.s_modeTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_SETMODE_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_SETMODE)));
            }

        }

        /// <summary>
        /// Writes a 32-bit value to the numbered parameter. The first packet argument is always 0.
        /// </summary>
        public void SetData(int ParamNo, int data)
        {
            NotifyOperationLog(Resources.IDS_MSG_WRITE);
            // BitConverter uses the machine byte order, so on a little-endian PC 0x01020304 gives
            // 04 03 02 01. Reversing it sends 01 02 03 04, with the most significant byte first.
            Byte[] write_data = BitConverter.GetBytes(data);
            Array.Reverse(write_data);

            // The cast to byte keeps only the low eight bits of ParamNo in the default unchecked
            // context, so 300 is sent as 44.
            EQUOCommandS_W sendCmd = new EQUOCommandS_W((Byte)0, (Byte)ParamNo, write_data);

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceS_W recvCmd = (EQUOResponceS_W)m_client.RecvResponce(this.s_wTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_WRITESETTING_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_WRITESETTING)));
            }
        }

        /// <summary>
        /// Reads a 32-bit value back in the same most-significant-byte-first order that SetData
        /// writes.
        /// </summary>
        public int GetData(int ParamNo)
        {
            NotifyOperationLog(Resources.IDS_MSG_READ);
            EQUOCommandS_R sendCmd = new EQUOCommandS_R((Byte)0, (Byte)ParamNo);

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceS_R recvCmd = (EQUOResponceS_R)m_client.RecvResponce(this.s_rTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));
            // Reverses the reply's own array in place. For example, 00 00 01 2C becomes 2C 01 00
            // 00, which a little-endian PC reads as 300. BitConverter.ToInt32 throws
            // ArgumentException if the array has fewer than four bytes.
            Array.Reverse(recvCmd.Data);

            // The value is decoded before the reply codes are checked, so a failed reply can still
            // raise a conversion exception before the ESRemoteException below.
            Int32 read_data = BitConverter.ToInt32(recvCmd.Data, 0);
            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_READSETTING_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_READSETTING)));
            }

            return read_data;
        }

        /// <summary>
        /// Asks the device to output its recorded data. The reply wait uses c_outrecTimeout, which
        /// defaults to ten minutes, because the call blocks until the device answers.
        /// </summary>
        public void OutputRecData()
        {
            NotifyOperationLog(Resources.IDS_MSG_OUTPUT);
            EQUOCommandC_OUTREC sendCmd = new EQUOCommandC_OUTREC();

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceC_OUTREC recvCmd = (EQUOResponceC_OUTREC)m_client.RecvResponce(this.c_outrecTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_WRITEDATA_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_WRITEDATA)));
            }
        }

        /// <summary>
        /// Sends the reset command and checks only the reply codes. Any later state must be read
        /// again with GetStatus, because the cached fields are not touched here.
        /// </summary>
        public void Reset()
        {
            NotifyOperationLog(Resources.IDS_MSG_RESET);
            EQUOCommandC_RESET sendCmd = new EQUOCommandC_RESET();

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceC_RESET recvCmd = (EQUOResponceC_RESET)m_client.RecvResponce(this.c_resetTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_RESET_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_RESET)));
            }
        }

        /// <summary>
        /// Clears the device alarm. The cached alarm state is not changed until the next GetStatus.
        /// </summary>
        public void ClearAlarm()
        {
            NotifyOperationLog(Resources.IDS_MSG_ALM_CLEAR);
            EQUOCommandC_CLRALM sendCmd = new EQUOCommandC_CLRALM();

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);

            EQUOResponceC_CLRALM recvCmd = (EQUOResponceC_CLRALM)m_client.RecvResponce(this.c_clralmTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_CLRALM_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_CLRALM)));
            }
        }

        /// <summary>
        /// Clears the device error. The cached error code is not changed until the next GetStatus.
        /// </summary>
        public void ClearError()
        {
            NotifyOperationLog(Resources.IDS_MSG_ERR_CLEAR);
            EQUOCommandC_CLRERR sendCmd = new EQUOCommandC_CLRERR();

            NotifyMsgLog(CreateLogString(LogType.Send, sendCmd.ToStringData()));
            m_client.SendCommand(sendCmd, this.sendCmdTimeout);
            EQUOResponceC_CLRERR recvCmd = (EQUOResponceC_CLRERR)m_client.RecvResponce(this.c_clrerrTimeout);
            NotifyMsgLog(CreateLogString(LogType.Recv, recvCmd.ToStringData()));

            if (recvCmd.GrammerCheckCode != 0 || recvCmd.ResponceCode != 0)
            {
                NotifyErrorLog(Resources.EXC_EPCIFCOMMAND_CLRERR_ERR);
                throw (new ESRemoteException(Convert.ToString(recvCmd.ResponceCode + ","
                                                              + recvCmd.GrammerCheckCode + ","
                                                              + Resources.STR_CMD_CLRERR)));
            }
        }

        /// <summary>
        /// Adds "[S]:" for sent packets and "[R]:" for received ones. Any other LogType value
        /// returns the data with no prefix.
        /// </summary>
        private string CreateLogString(LogType type, String data)
        {
            StringBuilder str = new StringBuilder();
            if (type == LogType.Send)
            {
                str.Append("[S]:");
            }
            else if (type == LogType.Recv)
            {
                str.Append("[R]:");
            }
            str.Append(data);
            
            return str.ToString();

        }


        /// <summary>
        /// Public so callers can add lines to the same debug log under the command caption. It
        /// writes to the same place as NotifyOperationLog, so the two kinds of message are told
        /// apart only by their text.
        /// </summary>
        public void NotifyMsgLog(string msg)
        {
            Util.Logger.ForDebug.Write(Util.LogLevel.Debug, Resources.IDS_MSG_COMMAND, msg);
        }

        /// <summary>
        /// Used for the operation messages at the start of each command, which come before the raw
        /// send/receive lines that NotifyMsgLog writes.
        /// </summary>
        private void NotifyOperationLog(string msg)
        {
            Util.Logger.ForDebug.Write(Util.LogLevel.Debug, Resources.IDS_MSG_COMMAND, msg);
        }

        private void NotifyErrorLog(string msg)
        {
        }
    }
}

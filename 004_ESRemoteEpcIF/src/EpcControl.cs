/*
 * Wraps one EPCIfCommand connection to an EPC device and runs each high-level operation as its own
 * connect, work and disconnect session. UpDated and the UPDATE command read the version, model ID
 * and status. Unless the device is in FTP or KM_SETTINGS mode, they also record the time gap and
 * read every parameter through the IEpc mapping that EPCFactory returns for the model.
 * ExecuteSelect gates most commands on the device status. ParameterSet switches the device to
 * setting-change mode, writes parameters with the model's mapping and resets it. The model ID,
 * parameter values and time gap are kept in fields that the getters return.
 */
using System;
using System.Collections.Generic;
using Util;
using ESRemoteEpcIF.Properties;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// EPC連携クラス
    /// </summary>
    public class EPCControl
    {

        /// <summary>
        /// EPC通信クラスインスタンス
        /// </summary>
        public EPCIfCommand EpcCommand;

        // モデルID
        private EpcModelId m_modelID;
        // EPC読み込み値
        private Dictionary<string, object> m_data;
        // 時刻差
        private long m_timeGap;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="host">接続先EPCホスト</param>
        /// <param name="port">接続先EPCポート</param>
        public EPCControl(string host, int port)
        {
            // Only creates the command object; nothing connects until an operation method runs.
            this.EpcCommand = new EPCIfCommand(host, port);
        }

        /// <summary>
        /// 取得データ取得
        /// </summary>
        /// <param name="name">項目名</param>
        /// <returns>項目値</returns>
        public object GetData(string name)
        {
            // m_data is set only by a completed parameter read. This throws if no read has
            // happened yet, or if the name is not a key of that model's table.
            return m_data[name];
        }

        /// <summary>
        /// EPCモデル取得
        /// </summary>
        /// <returns>EPCモデル</returns>
        public EpcModelId ModelID { get { return m_modelID; } }

        /// <summary>
        /// EPC時刻差取得
        /// </summary>
        /// <returns>EPC時刻差</returns>
        public long GetTimeGap()
        {
            // Returns the value stored by the last session that reached GetTime. FTP and
            // KM_SETTINGS status leave the previous value in place.
            return m_timeGap;
        }

        /// <summary>
        /// EPC動作状態取得
        /// </summary>
        /// <returns>EPC動作状態</returns>
        public EpcModeStatus GetStatusAct()
        {
            // Delegates straight to the command object without opening a connection.
            return EpcCommand.GetStatusAct();
        }

        /// <summary>
        /// EPCアラーム状態取得
        /// </summary>
        /// <returns>EPCアラーム状態</returns>
        public EpcAlarmStatus GetStatusAlarm()
        {
            return EpcCommand.GetStatusAlarm();
        }

        /// <summary>
        /// EPCエラー値取得
        /// </summary>
        /// <returns>EPCエラー値</returns>
        public int GetErrorCode()
        {
            return EpcCommand.GetErrorCode();
        }

        /// <summary>
        /// EPC記録データ数取得
        /// </summary>
        /// <returns>EPC記録データ数</returns>
        public int GetDataCount()
        {
            return EpcCommand.GetDataCount();
        }

        /// <summary>
        /// EPCと同期をする
        /// </summary>
        public void UpDated()
        {
            // The outer finally also covers a failed Connect, so Disconnect runs on every path out
            // of this method.
            try
            {
                // 通信接続
                try
                {
                    EpcCommand.Connect();
                }
                catch
                {
                    // Any connection failure is rethrown as ESRemoteException with the
                    // communication-error message, and the original exception is dropped.
                    throw new ESRemoteException(Resources.IDS_EQUO_ERROR_COM);
                }

                // バージョン取得
                EpcCommand.GetVersion();
                // EPCモデル取得
                EpcModelId id = EpcCommand.GetModelId();
                // The model ID is stored before the status read, so it stays current even if later
                // steps throw.
                m_modelID = id;
                // ステータス取得
                EpcCommand.GetStatus();
                // ステータス別の処理
                EpcModeStatus status = EpcCommand.GetStatusAct();
                // In FTP or KM_SETTINGS status neither the time gap nor the parameters are read,
                // so m_data and m_timeGap keep their previous values.
                switch (status)
                {
                    case EpcModeStatus.FTP:
                    case EpcModeStatus.KM_SETTINGS:
                        break;
                    default:
                        // EPC時刻取得
                        m_timeGap = EpcCommand.GetTime();
                        // データを読み込む
                        if (m_timeGap > 2000)
                            Logger.ForDebug.Write(LogLevel.Info, "UpDated", "Time gap is {0}", Convert.ToString(m_timeGap));
                        // The model ID read above selects the parameter mapping, so the values
                        // land under that model's keys.
                        IEpc epc = EPCFactory.Instance.GetEPC(id);
                        Dictionary<string, object> data = epc.ReadParam(EpcCommand);
                        m_data = data;
                        break;
                }
            }
            finally
            {
                // 通信切断
                EpcCommand.Disconnect();
            }
        }

        /// <summary>
        /// コマンドを実行をする
        /// </summary>
        /// <param name="cmd">コマンドタイプ</param>
        public void ExecuteSelect(Command cmd, int cmdData)
        {
            // cmdData is used only by CHANGE_KMX_MODE, where it is cast to EpcModeType; every
            // other command ignores it.
            try
            {
                // 通信接続
                try
                {
                    EpcCommand.Connect();
                }
                catch
                {
                    throw new ESRemoteException(Resources.IDS_EQUO_ERROR_COM);
                }

                // Each guarded branch reads the status in this same session right before acting.
                // When the status blocks the action, the method returns without error.
                if (cmd == Command.START_RECORDING)
                {
                    // 記録開始
                    EpcCommand.GetStatus();
                    // Starting, stopping, SD-card output and alarm clearing are skipped while the
                    // status is SETTING_KEY or SETTING_COM.
                    if (EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_KEY &&
                        EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_COM)
                    {
                        EpcCommand.StartRec();
                    }
                }
                else if (cmd == Command.STOP_RECORDING)
                {
                    // 記録終了
                    EpcCommand.GetStatus();
                    if (EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_KEY &&
                        EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_COM)
                    {
                        EpcCommand.StopRec();
                    }
                }
                else if (cmd == Command.WRITE_TO_SD_CARD)
                {
                    // 記録書き出し
                    EpcCommand.GetStatus();
                    if (EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_KEY &&
                        EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_COM)
                    {
                        EpcCommand.OutputRecData();
                    }
                }
                else if (cmd == Command.CLEAR_ALARM)
                {
                    // 警報リセット
                    EpcCommand.GetStatus();
                    EpcCommand.GetStatus();
                    if (EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_KEY &&
                        EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_COM)
                    {
                        EpcCommand.ClearAlarm();
                    }
                }
                else if (cmd == Command.TIME_ADJUSTMENT)
                {
                    // 時刻合わせ
                    EpcCommand.GetStatus();
                    // The clock is set in any status except REC.
                    if (EpcCommand.GetStatusAct() != EpcModeStatus.REC)
                    {
                        EpcCommand.SetTime();
                    }
                }
                else if (cmd == Command.RESTART)
                {
                    // 再起動
                    EpcCommand.Reset();
                }
                else if (cmd == Command.CLEAR_ERROR)
                {
                    // エラー解消
                    EpcCommand.GetStatus();
                    // Clearing an error is blocked only by SETTING_COM, not by SETTING_KEY.
                    if (EpcCommand.GetStatusAct() != EpcModeStatus.SETTING_COM)
                    {
                        EpcCommand.ClearError();
                    }
                }
                else if (cmd == Command.UPDATE)
                {
                    // EPC情報取得
                    // バージョン取得
                    EpcCommand.GetVersion();
                    // EPCモデル取得
                    EpcModelId id = EpcCommand.GetModelId();
                    m_modelID = id;
                    // ステータス取得
                    EpcCommand.GetStatus();
                    EpcModeStatus status = EpcCommand.GetStatusAct();
                    // Follows the same path as UpDated, except that no time-gap log entry is
                    // written.
                    switch (status)
                    {
                        case EpcModeStatus.FTP:
                        case EpcModeStatus.KM_SETTINGS:
                            break;
                        default:
                            // EPC時刻取得
                            m_timeGap = EpcCommand.GetTime();
                            // EPC情報データ取得取得
                            IEpc epc = EPCFactory.Instance.GetEPC(id);
                            Dictionary<string, object> data = epc.ReadParam(EpcCommand);
                            m_data = data;
                            break;
                    }
                }
                else if (cmd == Command.CHANGE_KMX_MODE)
                {
                    // Mode変更
                    EpcCommand.SetMode((EpcModeType)cmdData);
                }
                else
                {
                    // Any command not handled above throws, and the finally still disconnects.
                    throw new ESRemoteException(Resources.EXC_EPCCONTROL_EXEC_ERR);
                }
            }
            finally
            {
                // 通信切断
                EpcCommand.Disconnect();
            }
        }

        /// <summary>
        /// パラメータを設定する
        /// </summary>
        /// <param name="dict">パラメータ－値一覧</param>
        public void ParameterSet(Dictionary<string, object> dict)
        {
            // 通信接続
            try
            {
                // Connect sits outside the try/finally below, so Disconnect runs only once a
                // connection has been made.
                EpcCommand.Connect();
            }
            catch
            {
                throw new ESRemoteException(Resources.IDS_EQUO_ERROR_COM);
            }

            try
            {
                // EPC情報取得
                // バージョン取得
                EpcCommand.GetVersion();
                // EPCモデル取得
                EpcModelId id = EpcCommand.GetModelId();
                // The device's own model ID decides which mapping reads dict, so dict keys must
                // match that model's table; WriteParam ignores keys the table lacks.
                m_modelID = id;
                // モード変更（SETTING_CHANGE）
                EpcCommand.SetMode(EpcModeType.SETTING_CHANGE);
                // EPC情報データ設定
                IEpc epc = EPCFactory.Instance.GetEPC(id);
                // The writes come after the switch to SETTING_CHANGE mode, and Reset runs only if
                // every write returns without throwing.
                epc.WriteParam(EpcCommand, dict);
                // 再起動
                EpcCommand.Reset();
            }
            finally
            {
                // 通信切断
                EpcCommand.Disconnect();
            }
        }
    }
}

/*
 * Hands out one shared handler per device model. The first read of Instance builds the factory and
 * registers a THX21, DPX21, KMX21 and CTX21 handler in a static table. GetEPC then looks up a
 * handler by model id. RESULT, MESSAGE and VALUE are the keys of the dictionaries that CheckParam
 * returns.
 */
using System.Collections.Generic;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// EPC管理クラスのファクトリークラス
    /// </summary>
    public class EPCFactory
    {
        /// <summary>
        /// result 返却情報のキー定義
        /// </summary>
        public const string RESULT = "RESULT";
        /// <summary>
        /// message 返却情報のキー定義
        /// </summary>
        public const string MESSAGE = "MESSAGE";

        /// <summary>
        /// value 返却情報のキー定義
        /// </summary>
        public const string VALUE = "VALUE";


        /// <summary>
        /// 対象デバイスパラメーター入力チェック判定
        /// </summary>
        public enum ResultCode : int
        {
            CHECK_OK      = 0,      /**< パラメーターOK */
            CHECK_NG      = 1,      /**< パラメーターNG */
            CHECK_NONE    = 2,      /**< チェック不要
                                  パラメーター以外のユーザー入力項目（交信設定など） */
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        private EPCFactory() { }

        private static Dictionary<EpcModelId, IEpc> m_epc = new Dictionary<EpcModelId, IEpc>();
        private static EPCFactory m_instance = null;

        /// <summary>
        /// インスタンス取得プロパティー
        /// </summary>
        public static EPCFactory Instance
        {
            get
            {
                if (m_instance == null)
                {
                    m_instance = new EPCFactory();

                    // Filled only on first access, so every GetEPC caller for a model shares one
                    // handler, including the dictionary that the CTX21 and DPX21 ReadParam methods
                    // refill.
                    m_epc[EpcModelId.THX21] = new EPC_THX21();
                    m_epc[EpcModelId.DPX21] = new EPC_DPX21();
                    m_epc[EpcModelId.KMX21] = new EPC_KMX21();
                    m_epc[EpcModelId.CTX21] = new EPC_CTX21();
                }
                return m_instance;
            }
        }

        /// <summary>
        /// 指定モデルのEPC管理クラス取得する
        /// </summary>
        /// <param name="id">モデルID</param>
        /// <returns>EPC管理クラス</returns>
        public IEpc GetEPC(EpcModelId id)
        {
            // An instance only comes from Instance, so the table is filled by now; an id with no
            // entry makes the indexer throw KeyNotFoundException.
            return m_epc[id];
        }
    }
}

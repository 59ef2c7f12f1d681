using System;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// 独自例外クラス
    /// </summary>
    public class ESRemoteException : System.ApplicationException
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="msg">エラーメッセージ</param>
        public ESRemoteException(string msg)
            : base(msg)
        {
        }
    }
}

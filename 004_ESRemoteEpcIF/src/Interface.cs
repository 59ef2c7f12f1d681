/*
 * Declares IEpc, which reads, writes and checks parameters as string-keyed object dictionaries,
 * plus a send/receive log type.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace ESRemoteEpcIF {
    using ParamDict = Dictionary<string, object>;

    public interface IEpc {
        ParamDict ReadParam(EPCIfCommand cmd);
        void WriteParam(EPCIfCommand cmd, ParamDict dict);

        ParamDict CheckParam(string name, string data, DataGridViewRow deviceData);
    }

    public enum LogType { Send, Recv }
}

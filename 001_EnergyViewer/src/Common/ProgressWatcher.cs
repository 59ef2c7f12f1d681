/*
 * Counts calls to Progress toward a fixed maximum and raises ProgressEvent with the running count
 * and a message. The message is built by inserting the whole percentage into the caller's format
 * string. IsCanceled is only a flag that callers set and read; nothing in this class checks it.
 */
using System;

namespace EnergyViewer.Common 
{
    public class ProgressWatcher
    {
        public event ProgressEventHandler ProgressEvent;

        public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);

        public bool IsCanceled
        {
            get { return _isCanceled; }
            set { _isCanceled = value; }
        }

        private int _progress;
        private bool _isCanceled;
        private string _message = string.Empty;
        private int _progressMaximumValue;

        public ProgressWatcher(string progressMessage, int progressMaximumValue)
        {
            _message = progressMessage;
            _progressMaximumValue = progressMaximumValue;
        }

        public void Progress()
        {
            _progress++;
            // The percentage is truncated toward zero. For example, 1 call out of a maximum of 3
            // gives 33, which fills {0} in the message.
            int per = (int)((double)_progress / (double)_progressMaximumValue * 100);
            if (ProgressEvent != null)
            {
                ProgressEventArgs e = new ProgressEventArgs();
                e.Value = _progress;
                e.Message = string.Format(_message, per);
                ProgressEvent(this,e);
            }
        }
    }
public class ProgressEventArgs : EventArgs
    {
        public int Value;
        public string Message = String.Empty;
    }
}

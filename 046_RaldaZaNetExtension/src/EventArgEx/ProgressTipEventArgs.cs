using System;

namespace RaldaZa.NetExtension.EventArgEx
{
    /// <summary>
    /// 文件打开过程中的进度提示
    /// </summary>
    public class ProgressTipEventArgs : EventArgs
    {
        private readonly string _message;

        public string Message
        {
            get { return _message; }
        }

        public ProgressTipEventArgs(string message)
        {
            _message = message;
        }
    }
}

/*
 * Immutable event data holding an error's message and stack trace as plain strings;
 * CustomFileManager raises it through OperateError when a save fails.
 */
using System;

namespace RaldaZa.NetExtension.EventArgEx
{
    public class ExceptionEventArgs:EventArgs
    {
        private readonly string _message;

        public string Message
        {
            get { return _message; }
        }

        private readonly string _stackTrace;

        public string StackTrace
        {
            get { return _stackTrace; }
        }

        public ExceptionEventArgs(string message, string stackTrace)
        {
            _message = message;
            _stackTrace = stackTrace;
        }
    }
}

/*
 * Pairs a numeric return code with a text message, both settable with no checks, so callers judge
 * success from the values that were set.
 */
namespace FENLALIO.Model
{
    public class State
    {
        private int _ReturnCode;
        /// <summary>
        /// 正常返回
        /// </summary>
        public int ReturnCode
        {
            get { return _ReturnCode; }
            set { _ReturnCode = value; }
        }

        /// <summary>
        /// Null until assigned.
        /// </summary>
        private string _ReturnInfo;
        /// <summary>
        /// 正常返回
        /// </summary>
        public string ReturnInfo
        {
            get { return _ReturnInfo; }
            set { _ReturnInfo = value; }
        }
    }
}

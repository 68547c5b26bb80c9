/*
 * Carries an application package's identifier, name and open flag as plain get/set properties over
 * private fields, with no checks on any value.
 */
namespace FENLALIO.Model
{
    public class PackInfo
    {
        private string _SoftWareApplicationPackID;
        /// <summary>
        /// 软件应用程序包标识
        /// </summary>
        public string SoftWareApplicationPackID
        {
            get { return _SoftWareApplicationPackID; }
            set { _SoftWareApplicationPackID = value; }
        }

        private string _SoftWareApplicationPackName;
        /// <summary>
        /// 软件应用程序包名称
        /// </summary>
        public string SoftWareApplicationPackName
        {
            get { return _SoftWareApplicationPackName; }
            set { _SoftWareApplicationPackName = value; }
        }
        /// <summary>
        /// Kept as an int, not a bool, so callers must agree which numbers mean open; nothing here
        /// limits its range, and it is 0 until set.
        /// </summary>
        private int _IsOpen;
        /// <summary>
        /// 是否开窗
        /// </summary>
        public int IsOpen
        {
            get { return _IsOpen; }
            set { _IsOpen = value; }
        }
    }
}

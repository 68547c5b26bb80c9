/*
 * Wraps a single FamilyLibraryFileInfo in Data together with status, log ID, message and server
 * time fields, each a plain pass-through property.
 */
using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    public class FamilyLibraryFileModel
    {
        /// <summary>
        /// An instance whose Status was never assigned also reads 0, the same value documented as
        /// success, so an unset Status cannot be told apart from a successful one.
        /// </summary>
        private int _status;
        private string _logid;
        private string _message;
        /// <summary>
        /// Reads as DateTime.MinValue when no server time was assigned.
        /// </summary>
        private DateTime _servertime;
        private FamilyLibraryFileInfo _data;

        #region Entity

        /// <summary>
        /// 状态0：表示成功
        /// </summary>
        public int Status
        {
            get
            {
                return _status;
            }
            set
            {
                _status = value;
            }
        }
        public string LogId
        {
            get
            {
                return _logid;
            }
            set
            {
                _logid = value;
            }
        }
        public string Message
        {
            get
            {
                return _message;
            }
            set
            {
                _message = value;
            }
        }
        public DateTime ServerTime
        {
            get
            {
                return _servertime;
            }
            set
            {
                _servertime = value;
            }
        }
        /// <summary>
        /// Holds one record, not a FamilyLibraryFileListData, and stays null until set, so callers
        /// should check it before reading its fields.
        /// </summary>
        public FamilyLibraryFileInfo Data
        {
            get
            {
                return _data;
            }
            set
            {
                _data = value;
            }
        }

        #endregion Entity
    }
}

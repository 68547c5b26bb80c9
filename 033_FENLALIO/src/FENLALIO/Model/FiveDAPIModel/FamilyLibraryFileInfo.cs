/*
 * Holds one component library record as plain mutable properties: descriptive fields, two attached
 * File_Info objects, review and workflow fields, and creation and update stamps. Each property
 * only reads or writes its private backing field, with no validation, conversion or change
 * notification, so a getter returns exactly what was last assigned. Value-type members
 * (AuditStatus, Sort, CreatedTime, UpdatedTime) read as 0 or DateTime.MinValue until set, while
 * string, nullable Guid and File_Info members read as null. FamilyLibraryFileListData carries many
 * of these records and FamilyLibraryFileModel carries one.
 */
using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    public class FamilyLibraryFileInfo
    {
        private string _categoryname;
        /// <summary>
        /// Nullable, so a record with no identifier yet reads as null, which stays distinct from
        /// Guid.Empty.
        /// </summary>
        private Guid? _id;
        /// <summary>
        /// Kept as a string, unlike ID and CategoryID, so no Guid format is enforced on it.
        /// </summary>
        private string _organization_id;
        private string _name;
        /// <summary>
        /// Stored apart from _categoryname, so nothing here keeps the type ID and the type name in
        /// step; either can be set without the other.
        /// </summary>
        private Guid? _categoryid;
        private string _dimensionmarking;
        private string _material;
        private string _identifyingdata;
        private string _revitversion;
        private string _other;
        /// <summary>
        /// The setters store references, so the File_Info objects are shared with whoever assigned
        /// them, and assigning one object to both AnnexFile and PictureAnnexFile makes the two
        /// properties point at the same file record.
        /// </summary>
        private File_Info _annexfile;
        private File_Info _pictureannexfile;
        /// <summary>
        /// Plain int with no range check; an unset record reads as 0, and the meaning of each code
        /// is not defined in this class.
        /// </summary>
        private int _auditstatus;
        private string _workflowinstance_id;
        private string _currenttask;
        /// <summary>
        /// All past handlers fit in one string, so any splitting into individual users is left to
        /// the code that reads it.
        /// </summary>
        private string _historyusers;
        /// <summary>
        /// The starter's ID is kept in its own field, apart from the name in _username, and nothing
        /// links the two.
        /// </summary>
        private string _start_sysuser_id;
        /// <summary>
        /// Backs StartUserName, not CreatedUserName or UpdatedUserName, despite its generic name.
        /// </summary>
        private string _username;
        /// <summary>
        /// StartingTime and EndingTime are strings rather than DateTime, so any text is accepted
        /// and no ordering between start and end is checked.
        /// </summary>
        private string _startingtime;
        private string _endingtime;
        /// <summary>
        /// Defaults to 0, so records that never get a value all share position 0 and their order
        /// among themselves is not decided here.
        /// </summary>
        private int _sort;
        private string _createdusername;
        private string _createduserid;
        /// <summary>
        /// DateTime cannot be null, so an unset creation or update time reads as DateTime.MinValue
        /// and cannot be told apart from a value that really was MinValue.
        /// </summary>
        private DateTime _createdtime;
        private string _updateduserid;
        private string _updatedusername;
        private DateTime _updatedtime;

        #region Entity

        /// <summary>
        /// 具体类型名称
        /// </summary>
        public string CategoryName
        {
            get
            {
                return _categoryname;
            }
            set
            {
                _categoryname = value;
            }
        }
        public Guid? ID
        {
            get
            {
                return _id;
            }
            set
            {
                _id = value;
            }
        }
        /// <summary>
        /// 企业账号
        /// </summary>
        public string Organization_ID
        {
            get
            {
                return _organization_id;
            }
            set
            {
                _organization_id = value;
            }
        }
        /// <summary>
        /// 标题
        /// </summary>
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }
        /// <summary>
        /// 所属构件类型ID
        /// </summary>
        public Guid? CategoryID
        {
            get
            {
                return _categoryid;
            }
            set
            {
                _categoryid = value;
            }
        }
        /// <summary>
        /// 尺寸标注
        /// </summary>
        public string DimensionMarking
        {
            get
            {
                return _dimensionmarking;
            }
            set
            {
                _dimensionmarking = value;
            }
        }
        /// <summary>
        /// 材质
        /// </summary>
        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                _material = value;
            }
        }
        /// <summary>
        /// 参数数据
        /// </summary>
        public string IdentifyingData
        {
            get
            {
                return _identifyingdata;
            }
            set
            {
                _identifyingdata = value;
            }
        }
        /// <summary>
        /// 创建构件的Revit版本
        /// </summary>
        public string RevitVersion
        {
            get
            {
                return _revitversion;
            }
            set
            {
                _revitversion = value;
            }
        }
        /// <summary>
        /// Carries no documented meaning or format; it is passed through as free text.
        /// </summary>
        public string Other
        {
            get
            {
                return _other;
            }
            set
            {
                _other = value;
            }
        }
        /// <summary>
        /// 提供构件的文件
        /// </summary>
        public File_Info AnnexFile
        {
            get
            {
                return _annexfile;
            }
            set
            {
                _annexfile = value;
            }
        }
        /// <summary>
        /// 预览图片
        /// </summary>
        public File_Info PictureAnnexFile
        {
            get
            {
                return _pictureannexfile;
            }
            set
            {
                _pictureannexfile = value;
            }
        }
        /// <summary>
        /// 审核状态
        /// </summary>
        public int AuditStatus
        {
            get
            {
                return _auditstatus;
            }
            set
            {
                _auditstatus = value;
            }
        }
        /// <summary>
        /// 流程实例
        /// </summary>
        public string WorkflowInstance_ID
        {
            get
            {
                return _workflowinstance_id;
            }
            set
            {
                _workflowinstance_id = value;
            }
        }
        /// <summary>
        /// 当前处理岗位
        /// </summary>
        public string CurrentTask
        {
            get
            {
                return _currenttask;
            }
            set
            {
                _currenttask = value;
            }
        }
        /// <summary>
        /// 历史处理人
        /// </summary>
        public string HistoryUsers
        {
            get
            {
                return _historyusers;
            }
            set
            {
                _historyusers = value;
            }
        }
        public string Start_SysUser_ID
        {
            get
            {
                return _start_sysuser_id;
            }
            set
            {
                _start_sysuser_id = value;
            }
        }
        /// <summary>
        /// 发起人
        /// </summary>
        public string StartUserName
        {
            // Reads _username, the field declared for the starter's name.
            get
            {
                return _username;
            }
            set
            {
                _username = value;
            }
        }
        /// <summary>
        /// 开始时间
        /// </summary>
        public string StartingTime
        {
            get
            {
                return _startingtime;
            }
            set
            {
                _startingtime = value;
            }
        }
        /// <summary>
        /// 结束时间
        /// </summary>
        public string EndingTime
        {
            get
            {
                return _endingtime;
            }
            set
            {
                _endingtime = value;
            }
        }
        /// <summary>
        /// 序号码
        /// </summary>
        public int Sort
        {
            get
            {
                return _sort;
            }
            set
            {
                _sort = value;
            }
        }
        /// <summary>
        /// 添加人
        /// </summary>
        public string CreatedUserName
        {
            get
            {
                return _createdusername;
            }
            set
            {
                _createdusername = value;
            }
        }
        /// <summary>
        /// 添加人ID
        /// </summary>
        public string CreatedUserID
        {
            get
            {
                return _createduserid;
            }
            set
            {
                _createduserid = value;
            }
        }
        /// <summary>
        /// 添加时间
        /// </summary>
        public DateTime CreatedTime
        {
            get
            {
                return _createdtime;
            }
            set
            {
                _createdtime = value;
            }
        }
        /// <summary>
        /// 修改人ID
        /// </summary>
        public string UpdatedUserID
        {
            get
            {
                return _updateduserid;
            }
            set
            {
                _updateduserid = value;
            }
        }
        /// <summary>
        /// 修改人
        /// </summary>
        public string UpdatedUserName
        {
            get
            {
                return _updatedusername;
            }
            set
            {
                _updatedusername = value;
            }
        }
        /// <summary>
        /// 修改时间
        /// </summary>
        public DateTime UpdatedTime
        {
            get
            {
                return _updatedtime;
            }
            set
            {
                _updatedtime = value;
            }
        }

        #endregion Entity
    }
}

/*
 * Defines the result containers for file listings and for the data-service experience application.
 * FilePage pairs a list of FileAndDirectoryInfo with its PageInfo. The other types add a State to
 * a payload: a single FileDetail, a paged listing, a list of FileDirectory, or an ApplyInfo with
 * PackInfo items. All members are plain settable properties with no logic, so keeping a list and
 * its counts consistent is left to whoever fills them.
 */
using System.Collections.Generic;


using System.Linq.Expressions;

namespace FENLALIO.Model
{
    //大文件目录DataSet返回
    public class FilePage
    {
        private List<FileAndDirectoryInfo> _filelist;
        private PageInfo _pageinfo;

        /// <summary>
        /// Nothing ties FileList.Count to PageInfo, since both are set separately, and PageCount is
        /// stored rather than computed from RecordCount and PageSize.
        /// </summary>
        public List<FileAndDirectoryInfo> FileList { get; set; }
        public PageInfo PageInfo{get;set;}
    }
     //文件子系统--单个文件信息
    public class DownFileJson
    {
        private FileDetail _filedetail;
        private State _state;
        public FileDetail FileDetail { get; set; }
        public State State { get; set; }
    }

    //大文件目录和文件信息
    public class FileDirectoryListJosn
    {
        private List<FileAndDirectoryInfo> _filelist;
        private PageInfo _pageinfo;
        private State _state;

        public List<FileAndDirectoryInfo> FileList { get; set; }
        public PageInfo PageInfo { get; set; }
        public State State { get; set; }
    }
    //用户目录列表
    public class UserDirectoryListJosn
    {
        private List<FileDirectory> _directorylist;
        private State _state;

        public List<FileDirectory> DirectoryList { get; set; }
        public State State { get; set; }
    }
    #region 数据服务体验
    /// <summary>
    /// Until assigned, ApplyInfo, the PackInfo list and State are null. A reader must check each
    /// before use.
    /// </summary>
    public class tbSysUserExperienceApplyJson
    {
        private ApplyInfo _applyinfo;
        private List<PackInfo> _packinfo;
        private State _state;

        public ApplyInfo ApplyInfo { get; set; }
        public List<PackInfo> PackInfo { get; set; }
        public State State { get; set; }
    }
    #endregion

    #region 传数据包
    /// <summary>
    /// UserID, ExperienceArea, ExperienceTimeLimit and AuditStatus are ints that stay 0 until set,
    /// and this class gives no meaning to their values.
    /// </summary>
    public class ApplyInfo
    {
        private int _userid;
        private string _virtualaccount;
        private string _unitname;
        private string _unitaddress;
        private string _usefunction;
        private int _experiencearea;
        private int _experiencetimelimit ;
        private int _auditstatus;
        private string _username;
        private string _loginparameter;
        private string _auditremark;
        private string _relationinfo;
        
        //用户ID
        public int UserID { get; set; }
        //虚拟帐号
        public string VirtualAccount { get; set; }
        //单位名称
        public string UnitName { get; set; }
        //单位地址
        public string UnitAddress { get; set; }
        //用途
        public string UseFunction { get; set; }
        //可体验区域
        public int ExperienceArea { get; set; }
        //可体验时长
        public int ExperienceTimeLimit { get; set; }
        //审核状态
        public int AuditStatus { get; set; }
        //操作人员
        public string UserName { get; set; }
        //登录参数
        public string LoginParameter { get; set; }
        //审批备注
        public string AuditRemark { get; set; }
        //涉及政务信息系统名称
        public string RelationInfo { get; set; }
    }
    #endregion
}

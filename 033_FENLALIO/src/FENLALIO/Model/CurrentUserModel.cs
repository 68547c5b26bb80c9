namespace FENLALIO.Model
{
    /// <summary>
    /// Several contact and audit fields are typed as object, so a null or a value of any JSON type
    /// deserializes without error.
    /// </summary>
    public class CurrentUserModel
    {
        /// <summary>
        /// 编号
        /// </summary>
        public string ID { get; set; }

        /// <summary>
        /// 账户
        /// </summary>
        public string Account { get; set; }

        /// <summary>
        /// 用户名
        /// </summary>
        public string RealName { get; set; }

        /// <summary>
        /// 手机号码
        /// </summary>
        public object PhoneNumber { get; set; }

        /// <summary>
        /// 邮箱地址
        /// </summary>
        public object Email { get; set; }

        /// <summary>
        /// 性别(0女1男(1和3都是男))
        /// </summary>
        public int Gender { get; set; }

        /// <summary>
        /// 身份证号码
        /// </summary>
        public object IdentityNumber { get; set; }

        /// <summary>
        /// 头像
        /// </summary>
        public object Avatar { get; set; }

        /// <summary>
        /// 头像访问URL
        /// </summary>
        public object AvatarUrl { get; set; }

        /// <summary>
        /// 用户角色(0用户 1管理员 2审核员 3业务员 4导入员 5业务审批 6专业领队)
        /// </summary>
        public int Role { get; set; }

        /// <summary>
        /// 成绩系统的用户ID
        /// </summary>
        public int CXUserID { get; set; }

        /// <summary>
        /// 密码是否编辑过
        /// </summary>
        public bool IsPasswordEdited { get; set; }

        /// <summary>
        /// Defaults to 0 when the value is absent from the source data.
        /// </summary>
        public int Sort { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public object CreatedUserName { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public object CreatedUserID { get; set; }

        /// <summary>
        /// 创建时间
        /// </summary>
        public string CreatedTime { get; set; }

        /// <summary>
        /// Typed as object, unlike CreatedTime and UpdatedTime, so a null or numeric id still
        /// deserializes.
        /// </summary>
        public object UpdatedUserID { get; set; }

        public object UpdatedUserName { get; set; }

        /// <summary>
        /// 编辑时间
        /// </summary>
        public string UpdatedTime { get; set; }

        /// <summary>
        /// 是否删除
        /// </summary>
        public bool IsDeleted { get; set; }

        /// <summary>
        /// 会话：登录令牌、签名密码、通讯ID、用户与数据库编号、账户类型、文件服务器地址
        /// </summary>
        public string TokenID { get; set; }
        public string Token { get; set; }
        public string SignPwd { get; set; }
        public string CommunicationKeyID { get; set; }
        public int Number { get; set; }
        public int DataBaseNumber { get; set; }
        public int AccountType { get; set; }
        public string UploadServerPath { get; set; }
    }
}

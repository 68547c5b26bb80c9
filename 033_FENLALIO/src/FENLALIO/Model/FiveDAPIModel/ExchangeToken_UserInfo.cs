using System;
using System.Collections.Generic;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// Holds the user profile returned by the token exchange, filled by Newtonsoft.Json matching
    /// property names. Any list or string the response leaves out stays null, so check before use.
    /// </summary>
    public class ExchangeToken_UserInfo
    {
        /// <summary>
        /// 用户ID，唯一标识
        /// </summary>
        public string ID { get; set; }

        /// <summary>
        /// 登录账号
        /// </summary>
        public string Account { get; set; }

        /// <summary>
        /// 真实姓名
        /// </summary>
        public string RealName { get; set; }

        /// <summary>
        /// 手机号码
        /// </summary>
        public string PhoneNumber { get; set; }

        /// <summary>
        /// 邮箱地址
        /// </summary>
        public string Email { get; set; }

        /// <summary>
        /// 性别（0 未填写 1 男 2 女）
        /// </summary>
        public int Gender { get; set; }

        /// <summary>
        /// 身份证号
        /// </summary>
        public string IdentityNumber { get; set; }

        /// <summary>
        /// 头像ID
        /// </summary>
        public string Avatar { get; set; }

        /// <summary>
        /// 头像URL
        /// </summary>
        public string AvatarUrl { get; set; }

        /// <summary>
        /// 关联组织ID
        /// </summary>
        public List<OrgUsersInfo> OrgUsers { get; set; }

        /// <summary>
        /// 关联单位项目JSON
        /// </summary>
        public string ProjectUsers { get; set; }

        /// <summary>
        /// 关联学员基本信息
        /// </summary>
        public string EduUsers { get; set; }

        /// <summary>
        /// 用户类型
        /// </summary>
        public int UserType { get; set; }

        /// <summary>
        /// 组织机构
        /// </summary>
        public List<SysUserOrgInfoDTO> SysUserOrgInfoDtos { get; set; }

        /// <summary>
        /// 用户电子签名地址
        /// </summary>
        public string SignaturePicture { get; set; }

        /// <summary>
        /// 排序码
        /// </summary>
        public int Sort { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public string CreatedUserName { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public string CreatedUserID { get; set; }

        /// <summary>
        /// 创建时间
        /// </summary>
        public DateTime? CreatedTime { get; set; }

        /// <summary>
        /// 更新用户ID
        /// </summary>
        public string UpdatedUserID { get; set; }

        /// <summary>
        /// 更新用户名称
        /// </summary>
        public string UpdatedUserName { get; set; }

        /// <summary>
        /// 更新时间
        /// </summary>
        public DateTime? UpdatedTime { get; set; }
    }
    /// <summary>
    /// One organization membership of the user, tying the user ID to an organization, department
    /// and role. The user also carries its own copy of the audit fields.
    /// </summary>
    public class OrgUsersInfo
    {
        /// <summary>
        /// 用户ID
        /// </summary>
        public string SysUser_ID { get; set; }

        /// <summary>
        /// 组织ID
        /// </summary>
        public string Organization_ID { get; set; }

        /// <summary>
        /// 部门ID
        /// </summary>
        public string Department_ID { get; set; }

        /// <summary>
        /// 角色ID
        /// </summary>
        public string Role_ID { get; set; }

        /// <summary>
        /// 个人简介
        /// </summary>
        public string SimpleDescription { get; set; }

        /// <summary>
        /// 证书附件
        /// </summary>
        public string Certificate { get; set; }

        /// <summary>
        /// 关联ID
        /// </summary>
        public string Relations { get; set; }

        /// <summary>
        /// Has no summary. It sits next to the user's own UserType, and the shown code does not say
        /// whether the two must agree.
        /// </summary>
        public int UserType { get; set; }

        /// <summary>
        /// A plain string, so leading zeros or letters pass through as the server sends them.
        /// </summary>
        public string UserNO { get; set; }

        /// <summary>
        /// 排序码
        /// </summary>
        public int Sort { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public string CreatedUserName { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public string CreatedUserID { get; set; }

        /// <summary>
        /// 创建时间
        /// </summary>
        public DateTime? CreatedTime { get; set; }

        /// <summary>
        /// 更新用户ID
        /// </summary>
        public string UpdatedUserID { get; set; }

        /// <summary>
        /// 更新用户名称
        /// </summary>
        public string UpdatedUserName { get; set; }

        /// <summary>
        /// 更新时间
        /// </summary>
        public DateTime? UpdatedTime { get; set; }

    }
    /// <summary>
    /// Organization entry in SysUserOrgInfoDtos. It is keyed by Org_ID, whereas OrgUsersInfo uses
    /// Organization_ID for the same kind of value.
    /// </summary>
    public class SysUserOrgInfoDTO
    {
        /// <summary>
        /// 组织ID
        /// </summary>
        public string Org_ID { get; set; }

        /// <summary>
        /// Display name of the organization, kept beside Org_ID so no second lookup is needed to
        /// show it.
        /// </summary>
        public string OrgName { get; set; }

        /// <summary>
        /// 个人简介
        /// </summary>
        public string SimpleDescription { get; set; }

        /// <summary>
        /// 证书附件
        /// </summary>
        public string Certificate { get; set; }

        /// <summary>
        /// 学员编号
        /// </summary>
        public string UserNO { get; set; }

        /// <summary>
        /// Typed as string, not a list, so a JSON array in this field will not bind to it. Any role
        /// data has to be parsed separately.
        /// </summary>
        public string OrgUserRoleDtos { get; set; }
    }
}

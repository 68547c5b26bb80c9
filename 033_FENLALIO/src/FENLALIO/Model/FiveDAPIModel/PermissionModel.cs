using System;
using System.Collections.Generic;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// Response envelope for a permission query. Data can be null, so check it before reading the
    /// relations or menus.
    /// </summary>
    public class PermissionModel
    {
        public int Status { get; set; }

        public string LogId { get; set; }

        public string Message { get; set; }

        /// <summary>
        /// This is a non-nullable DateTime, so it stays at DateTime.MinValue when the reply omits
        /// it.
        /// </summary>
        public DateTime ServerTime { get; set; }

        public RelationsInfoData Data { get; set; }
    }

    /// <summary>
    /// Relations and Permissions are lists that may be null or empty. IsAdmin is read separately
    /// from them.
    /// </summary>
    public class RelationsInfoData
    {
        //是否为管理员账户 false=非管理员，true=管理员
        public bool IsAdmin { get; set; }

        //关系信息
        public List<RelationsInfo> Relations { get; set; }

        //路由菜单权限
        public List<PermissionsItem> Permissions { get; set; }
    }

    /// <summary>
    /// A user's link to an organisation, project, department and role. Those IDs are nullable, so
    /// any of them may be absent in a relation. SysUser and Role are typed as object, so their
    /// contents have no fixed shape here.
    /// </summary>
    public class RelationsInfo
    {
        /// <summary>
        /// 用户ID
        /// </summary>
        public Guid SysUser_ID { get; set; }

        /// <summary>
        /// 用户数据
        /// </summary>
        public object SysUser { get; set; }

        /// <summary>
        /// 组织ID
        /// </summary>
        public Guid? Organization_ID { get; set; }

        /// <summary>
        /// 项目ID
        /// </summary>
        public Guid? Project_ID { get; set; }
        /// <summary>
        /// 用户部门ID
        /// </summary>
        public Guid? Department_ID { get; set; }
        /// <summary>
        /// 部门名称
        /// </summary>
        public string DepartmentName { get; set; }
        /// <summary>
        /// 外键---显示用，非数据表
        /// </summary>
        public string Department { get; set; }
        /// <summary>
        /// 用户角色ID
        /// </summary>
        public Guid? Role_ID { get; set; }
        /// <summary>
        /// 角色名称
        /// </summary>
        public string RoleName { get; set; }
        /// <summary>
        /// 外键---显示用，非数据表字段，取自数据表sys_role
        /// </summary>
        public object Role { get; set; }
        /// <summary>
        /// 是否主账号
        /// </summary>
        public bool IsMain { get; set; }
        /// <summary>
        /// 用户类型
        /// </summary>
        public int LevelType { get; set; }
        /// <summary>
        /// 选中的菜单路由id值
        /// </summary>
        public string UserPermissionMenus { get; set; }
        /// <summary>
        /// 添加菜单时，用户的菜单路由id全写
        /// </summary>
        public string PermissionMenus { get; set; }
        /// <summary>
        /// Ordering value. It defaults to 0 when not supplied.
        /// </summary>
        public int Sort { get; set; }
        /// <summary>
        /// 创建人名
        /// </summary>
        public string CreatedUserName { get; set; }
        /// <summary>
        /// 创建用户ID
        /// </summary>
        public string CreatedUserID { get; set; }
        /// <summary>
        /// 添加日期
        /// </summary>
        public DateTime CreatedTime { get; set; }

        /// <summary>
        /// This ID is a string, unlike SysUser_ID, which is a Guid.
        /// </summary>
        public string UpdatedUserID { get; set; }

        public string UpdatedUserName { get; set; }

        /// <summary>
        /// This is non-nullable, so a record that was never updated holds DateTime.MinValue rather
        /// than null.
        /// </summary>
        public DateTime UpdatedTime { get; set; }
    }

    //菜单权限
    public class PermissionsItem
    {
        /// <summary>
        /// 菜单路由id
        /// </summary>
        public Guid Menu_ID { get; set; }

        /// <summary>
        /// 菜单中的按钮权限
        /// </summary>
        public List<PermissionBtnItem> PermissionBtns { get; set; }
    }

    //菜单中的按钮权限
    public class PermissionBtnItem
    {
        /// <summary>
        /// 菜单路由id
        /// </summary>
        public Guid Menu_ID { get; set; }

        /// <summary>
        /// 操作按钮的值（菜单里的按钮的标识，由菜单自行控制，判断是否有权限）
        /// </summary>
        public string PermissionKey { get; set; }
    }
}

using System.Collections.Generic;
using System.Data;

namespace RaldaZa.NetExtension.Interface
{
    /// <summary>
    /// SQL数据库接口
    /// </summary>
    public interface ISqlDB
    {
        #region Methods

        /// <summary>
        /// 开始事务
        /// </summary>
        void BeginTransaction();

        /// <summary>
        /// 提交事务
        /// </summary>
        void CommitTransaction();

        /// <summary>
        /// 事务回滚
        /// </summary>
        void RollbackTransaction();

        /// <summary>
        /// 执行SQL查询语句
        /// </summary>
        /// <param name="sqlQuery">SQL查询脚本</param>
        DataTable ExecuteQuerySQL(string sqlQuery);

        /// <summary>
        /// 执行SQL查询语句
        /// </summary>
        /// <param name="sqlQuery">SQL查询脚本</param>
        /// <param name="parameters">参数值</param>
        DataTable ExecuteQuerySQL(string sqlQuery, params object[] parameters);

        /// <summary>
        /// 执行SQL查询语句
        /// </summary>
        /// <param name="sqlQuery">SQL查询脚本</param>
        /// <param name="parameters">参数值</param>
        DataTable ExecuteQuerySQL(string sqlQuery, IEnumerable<object> parameters);

        /// <summary>
        /// 执行增删改SQL语句，返回受影响行数
        /// </summary>
        /// <param name="sqlNonQuery">SQL增删改脚本</param>
        /// <param name="commit">是否提交事务处理</param>
        int ExecuteNonQuerySQL(string sqlNonQuery, bool commit);

        /// <summary>
        /// 执行增删改SQL语句，返回受影响行数
        /// </summary>
        /// <param name="sqlNonQuery">SQL增删改脚本</param>
        /// <param name="commit">是否提交事务处理</param>
        /// <param name="parameters">参数值</param>
        int ExecuteNonQuerySQL(string sqlNonQuery, bool commit, IEnumerable<object> parameters);

        /// <summary>
        /// 执行增删改SQL语句，返回受影响行数
        /// </summary>
        /// <param name="sqlNonQuery">SQL增删改脚本</param>
        /// <param name="commit">是否提交事务处理</param>
        /// <param name="parameters">参数值</param>
        int ExecuteNonQuerySQL(string sqlNonQuery, bool commit, params object[] parameters);
        #endregion
    }
}

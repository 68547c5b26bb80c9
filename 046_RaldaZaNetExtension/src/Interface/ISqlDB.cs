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

        // The members below are those that the AZ parts' database wrapper (049 SdfDB) implements and that its
        // callers (049, 067, 041, 061) use through this interface; the first commit's copy of the interface lacks them.

        /// <summary>
        /// 当前连接的数据库文件路径
        /// </summary>
        string DataSourcePath { get; }

        /// <summary>
        /// 打开数据库连接
        /// </summary>
        /// <param name="dbPath">数据库文件路径</param>
        /// <param name="password">数据库密码</param>
        bool Open(string dbPath, string password);

        /// <summary>
        /// 读取指定表的全部数据或指定字段
        /// </summary>
        DataTable GetTable(string tableName, params string[] fieldNames);

        /// <summary>
        /// 执行SQL查询语句，失败返回null
        /// </summary>
        DataTable GetTableBySql(string sqlCmd);

        /// <summary>
        /// 执行SQL查询语句，SQLParameters中的值依次绑定到“?”占位符
        /// </summary>
        bool QueryInterfacePara(string sSql, ref DataSet pRowSet, string sErrInfo);

        /// <summary>
        /// 执行增删改SQL语句，SQLParameters中的值依次绑定到“?”占位符
        /// </summary>
        bool ExecuteSQLCommand(string sql, bool commit, string errMsg);

        /// <summary>
        /// 数据库中是否存在指定名称的表
        /// </summary>
        bool IsTableName(string tableName);

        /// <summary>
        /// 数据库中所有表的名称
        /// </summary>
        List<string> GetAllTableName();

        /// <summary>
        /// 下一次 QueryInterfacePara/ExecuteSQLCommand 调用的参数值队列
        /// </summary>
        System.Collections.ArrayList SQLParameters { get; }
        #endregion
    }
}

// The member of DBOperationClass that 048 ReportCommonLib's reports read for their cover page.
using System.Data;

namespace SqlDbOperating
{
    public partial class DBOperationClass
    {
        /// <summary>
        /// One item of the project's information, by the name the report prints it under: 工程名称, 设计单位,
        /// 建筑单位 (the 建设单位), 编制人员. They are the columns name, designunit, createunit and writer of
        /// prj_project, the record the project's settings write. A name without a column there (审核人员), a
        /// missing record or a failed query give "".
        /// </summary>
        public static string GetPrj_Information(string name)
        {
            string column;
            switch (name)
            {
                case "工程名称": column = "name"; break;
                case "设计单位": column = "designunit"; break;
                case "建筑单位": case "建设单位": column = "createunit"; break;
                case "编制人员": column = "writer"; break;
                default: return "";
            }
            DataSet ds = null;
            SqlPublicModule.g_db.SqlParameters.Clear();
            if (!SqlPublicModule.g_db.QueryInterfacePara("select * from prj_project", ref ds, ""))
                return "";
            if (ds == null || ds.Tables.Count == 0 || ds.Tables[0].Rows.Count == 0 || !ds.Tables[0].Columns.Contains(column))
                return "";
            object value = ds.Tables[0].Rows[0][column];
            return value == null || value is System.DBNull ? "" : value.ToString();
        }
    }
}

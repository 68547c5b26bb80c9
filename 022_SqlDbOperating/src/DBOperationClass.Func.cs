using System.Collections.Generic;
using System.Data;

namespace SqlDbOperating
{
    /// <summary>
    /// The add-in's database helpers. The ones it shares with the CAD library (component ids, names,
    /// sizes and heights: Func.DBOperationClass) are that class's; the placed-component records
    /// (Func.LayParamClass) are handed on below under the names the add-in calls them by.
    /// </summary>
    public partial class DBOperationClass : Func.DBOperationClass
    {
        /// <summary>
        /// The values stored under name for the placed item id (one row each, e.g. the element ids of a
        /// room's floors under "floors"); values are appended to list.
        /// </summary>
        public static void GetLay_cpt_property(int id, string name, ref List<string> list)
        {
            DataSet ds = null;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(id);
            SqlPublicModule.g_db.SqlParameters.Add(name);
            if (!SqlPublicModule.g_db.QueryInterfacePara("select value from Pub_cpt_item_property where ParentItemID =? and Name =?", ref ds, ""))
                return;
            foreach (DataRow row in ds.Tables[0].Rows)
                list.Add(System.Convert.ToString(row[0]));
        }

        /// <summary>Removes the placed item id: its stored values and its own row.</summary>
        public static void DeleteLay_cpt_property(int id)
        {
            DeletePub_cpt_item_property(id);
            DeletePub_cpt_item(id);
        }
        // ---- placed components (lay_cpt_item and the records it points at): Func.LayParamClass's
        public static bool Getlay_cpt_itemIds(int pid, ref int id1, ref int id2, ref int id3, ref int id4) =>
            Func.LayParamClass.Getlay_cpt_itemIds(pid, ref id1, ref id2, ref id3, ref id4);
        public static void Insertlay_cpt_item(int pid, int id1, int id2, int id3, int id4) =>
            Func.LayParamClass.Insertlay_cpt_item(pid, id1, id2, id3, id4);
        public static int GetLay_cpt_itemNextId() => Func.LayParamClass.GetLay_cpt_itemNextId();

        public static bool GetLay_cpt_property(int pid, ref CadLib.PointDouble pt1, ref string upHeight1, ref CadLib.PointDouble pt2, ref string upheight2,
                                               ref string downHeight, ref string zcdheight, ref int IsProper) =>
            Func.LayParamClass.Getlay_cpt_property(pid, ref pt1, ref upHeight1, ref pt2, ref upheight2, ref downHeight, ref zcdheight, ref IsProper);
        public static void InsertLay_cpt_property(int pid, int IsProper, string upheight1, string upheight2, string downheight, string zcdheight,
                                                  double pt1x, double pt1y, double pt2x, double pt2y) =>
            Func.LayParamClass.Insertlay_cpt_property(pid, IsProper, upheight1, upheight2, downheight, zcdheight, pt1x, pt1y, pt2x, pt2y);
        public static void InsertLay_cpt_property(int pid, int IsProper) => Func.LayParamClass.Insertlay_cpt_property(pid, IsProper);
        public static int GetLay_cpt_propertyNextId() => Func.LayParamClass.GetLay_cpt_propertyNextId();

        public static bool GetLay_pole_param(int pid, ref double x, ref double y, ref double EddyAng, ref double jxAng) =>
            Func.LayParamClass.GetLay_pole_param(pid, ref x, ref y, ref EddyAng, ref jxAng);
        public static void Insertlay_pole_param(int pid, double ptx, double pty, double rotate, double jxAng) =>
            Func.LayParamClass.Insertlay_pole_param(pid, ptx, pty, rotate, jxAng);
        public static int GetLay_Pole_paramNextId() => Func.LayParamClass.GetLay_Pole_paramNextId();

        public static bool GetLay_cpt_tipboard_param(int pid, ref double x1, ref double y1, ref double x2, ref double y2, ref double angle, ref double height) =>
            Func.LayParamClass.GetLay_cpt_tipboard_param(pid, ref x1, ref y1, ref x2, ref y2, ref angle, ref height);
        public static bool Insertlay_tipBoard_Param(int pid, CadLib.PointDouble pt1, CadLib.PointDouble pt2, float Angle, double height) =>
            Func.LayParamClass.Insertlay_tipBoard_Param(pid, pt1, pt2, Angle, height);
        public static int Getlay_tipBoard_paramNextId() => Func.LayParamClass.Getlay_tipBoard_paramNextId();

        public static void Insertlay_Param(int pid, int IsProper, string name, string value) => Func.LayParamClass.Insertlay_Param(pid, IsProper, name, value);
        public static void Getlay_Param(int id4, string name, ref string value) => Func.LayParamClass.Getlay_Param(id4, name, ref value);
        public static int GetLay_ParamNextId() => Func.LayParamClass.GetLay_ParamNextId();

        /// <summary>
        /// The next free id below zero in tableName (the ids the program gives its own rows): one less than
        /// the smallest negative id, -1 when there is none, or -1 when the query fails.
        /// </summary>
        public static int GetMinTableNextID(string tableName)
        {
            DataSet ds = null;
            SqlPublicModule.g_db.SqlParameters.Clear();
            if (!SqlPublicModule.g_db.QueryInterfacePara("select min(id) from " + tableName + " where id<0", ref ds, "获取下一个id出错"))
                return -1;
            if (ds.Tables[0].Rows.Count == 0 || System.Convert.IsDBNull(ds.Tables[0].Rows[0][0]))
                return -1;
            int newId = System.Convert.ToInt32(ds.Tables[0].Rows[0][0]) - 1;
            return newId > 0 ? -1 : newId;
        }

        // ---- grid (axes) tables of a sheet: prj_axes, as Func.AxesTableClass reads it
        /// <summary>The ids of the grid tables of the sheet PaperId in id order; Nothing when there are none.</summary>
        public static void GetTableID(ref int[] ids, int PaperId)
        {
            ids = null;
            DataSet ds = null;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(PaperId);
            if (!SqlPublicModule.g_db.QueryInterfacePara("Select Id from prj_axes where pid=? order by id", ref ds, "查询轴网表不成功！"))
                return;
            if (ds.Tables[0].Rows.Count == 0) return;
            ids = new int[ds.Tables[0].Rows.Count];
            for (int i = 0; i < ids.Length; i++) ids[i] = System.Convert.ToInt32(ds.Tables[0].Rows[i]["id"]);
        }

        /// <summary>The kind of grid table id (1, 2, ...); 0 when the query fails or there is no such row.</summary>
        public static int GetAxesType(int id)
        {
            DataSet ds = null;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(id);
            if (!SqlPublicModule.g_db.QueryInterfacePara("select axestype from prj_axes where id=?", ref ds, "查询错误！"))
                return 0;
            if (ds.Tables[0].Rows.Count == 0) return 0;
            return System.Convert.ToInt32(ds.Tables[0].Rows[0][0]);
        }

        /// <summary>Angle, rotation and kind of grid table id; on a failed query they keep their values.</summary>
        public static void GetAxesInfoByID(int id, ref float txtAngle, ref float txtEddy, ref int AxesType)
        {
            DataSet ds = null;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(id);
            if (!SqlPublicModule.g_db.QueryInterfacePara("select axestype, angle,eddy,radius from prj_axes where id=?", ref ds, "得轴网信息出错！"))
                return;
            var row = ds.Tables[0].Rows[0];
            txtAngle = System.Convert.ToSingle(row["angle"]);
            txtEddy = System.Convert.ToSingle(row["eddy"]);
            AxesType = System.Convert.ToInt32(row["axestype"]);
        }

        /// <summary>
        /// The grid lines that AxesTableClass keeps for the current drawing (name, distance from the first line
        /// of its group, group 0 for X and 1 for Y), in the table axisinfo; nothing else in the tree reads it.
        /// </summary>
        public static void AddaxisInfo(string name, int dist, int type)
        {
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(name);
            SqlPublicModule.g_db.SqlParameters.Add(dist);
            SqlPublicModule.g_db.SqlParameters.Add(type);
            SqlPublicModule.g_db.ExecSQLPara("insert into axisinfo(name,dist,type) values(?,?,?)", true, "");
        }

        /// <summary>Empties the grid lines kept by <see cref="AddaxisInfo"/>.</summary>
        public static void DeleteaxisInfo()
        {
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.ExecSQLPara("delete from axisinfo", true, "");
        }
    }
}

/*
 * Static helpers that read and write rows of a shared SQL database through the global connection
 * SqlPublicModule.g_db, and use that data to delete Revit elements. Every method follows the same
 * steps: clear the shared parameter list, add values in the order of the ? placeholders, then run
 * ExecSQLPara for writes or QueryInterfacePara for reads. The parameter list is one shared object,
 * so each call rebuilds it from scratch and calls must not interleave. The Pub_cpt_item methods
 * create, rename, list, look up and delete items and their name/value properties, with helpers
 * that choose new IDs and numeric name suffixes. The floor and floor_type lookups map Revit
 * elements and floor numbers to stored values.
 */
using Autodesk.Revit.DB;
using GraphicsMathLib;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Runtime.CompilerServices;

namespace SqlDbOperating
{
    public partial class DBOperationClass
    {
        // 将每个房间 对应的套图 房间类型 楼层 等 添加到新房间上去

        /// <summary>
        /// 将每个房间 对应的套图 房间类型 楼层 等 添加到新房间上去
        /// </summary>
        /// <param name="id"></param>
        /// <param name="tj_ids"></param>
        /// <param name="qm_ids"></param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void UpdateRoom_Ins(int id, int tp_id, int ldm_id, List<int> tj_ids, List<int> qm_ids)
        {
            //更新
            string sql = "Update Pub_ProgItem Set BasePoint_IDInt=?,FloorType_IDInt=?,R_tjIDStr=?,R_qmIDStr=? where ID =" + id;
            // Clears values left by the previous statement on the shared g_db parameter list. The
            // four values added next bind to the four ? placeholders in order, while id is
            // concatenated into the SQL text.
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                SqlPublicModule.g_db.SqlParameters.Add(tp_id, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(ldm_id, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(tj_ids, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(qm_ids, default, default, default);
            }

            // Runs the update as plain text SQL with the four bound values.
            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }
        //公共表
        /// <summary>
        /// 插入公共表 如果bStuf 将ID后缀增加
        /// </summary>
        /// <param name="Classid"></param>
        /// <param name="ClassPre">id对应 预定义的前缀 UserData是id对应文件路径</param>
        /// <param name="bStuf"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int Insertpub_cpt_item(int Classid, string ClassPre, bool bStuf = true, string descript = "无描述")
        {
            // The suffix is the largest numeric ending after ClassPre among existing names, plus
            // one. For example, existing "Wall2" and "Wall5" with ClassPre "Wall" give 6. It is
            // computed even when bStuf is false.
            int tableID = DBOperationClass.GetNextPub_cpt_itemStuf(ClassPre);
            // The row ID comes from GetTableNextID for this table and is chosen independently of
            // the name suffix.
            int id = DBOperationClass.GetTableNextID("Pub_cpt_item");
            string name = ClassPre;
            // With bStuf true and the example above, the stored name is "Wall6". With bStuf false
            // the prefix itself is stored, so repeated calls can create several items with the
            // same name.
            if (bStuf)
                name = ClassPre + Conversions.ToString(tableID);
            string sql;
            // Seven positional values: the class id, the new ID, the name, the description and
            // three zeros, added below in exactly this order.
            sql = "Insert into Pub_cpt_item Values(?,?,?,?,?,?,?)";
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                SqlPublicModule.g_db.SqlParameters.Add(Classid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(id, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(descript, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(0, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(0, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(0, default, default, default);
            }

            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
            // Returns the ID chosen before the insert, so the caller can attach properties to the
            // new item.
            return id;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void UpadatePub_cpt_item(int id, string name, string descript = "无描述")
        {
            // Placeholders are filled in the order name, description, id, so the id is added last
            // even though the method takes it first.
            string sql = "Update Pub_cpt_item Set itemName=?,Description=? where ID =?";
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
            SqlPublicModule.g_db.SqlParameters.Add(descript, default, default, default);
            SqlPublicModule.g_db.SqlParameters.Add(id, default, default, default);
            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }

        //获取子id
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  Collection GetPub_cpt_itemColl(int pid)
        {
            // id sql
            string sql = "Select * From Pub_cpt_item where ParentItemID =?";
            // id name description
            Collection coll = new Collection();
            // Each collection entry is a three-element array {ID, itemName, Description} keyed by
            // itemName.
            string[] properties = new string[3];
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                SqlPublicModule.g_db.SqlParameters.Add(pid, default, default, default);
            }

            // QueryInterfacePara fills ds through the ref argument. When it reports failure, the
            // method falls through and returns null.
            if (SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds, ""))
            {
                // No children gives null rather than an empty Collection, so callers must check
                // for null before iterating.
                if (ds.Tables[0].Rows.Count == 0)
                {
                    ds.Dispose();
                    ds = null;
                    return null;
                }
                else
                {
                    int i = 0;
                    var loopTo = checked(ds.Tables[0].Rows.Count - 1);
                    for (i = 0; i <= loopTo; i++)
                    {
                        // The Collection key is the item name, so when two children share a name
                        // only the first row read is kept. Adding the duplicate key would
                        // otherwise throw.
                        if (coll.Contains(ds.Tables[0].Rows[i]["itemName"].ToString()))
                        {
                            continue;
                        }
                        else
                        {
                            // A fresh array per row is needed because the Collection stores the
                            // array reference. Reusing one array would make every entry show the
                            // last row.
                            properties = new string[3];
                            properties[0] = ds.Tables[0].Rows[i]["ID"].ToString();
                            properties[1] = ds.Tables[0].Rows[i]["itemName"].ToString();
                            properties[2] = ds.Tables[0].Rows[i]["Description"].ToString();
                            coll.Add(properties, ds.Tables[0].Rows[i]["itemName"].ToString());
                        }
                    }

                    ds.Dispose();
                    ds = null;
                    return coll;
                }
            }
            return null;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void DeletePub_cpt_item(int id)
        {
            // Deletes only the item row with this ID. Its rows in Pub_cpt_item_property are not
            // touched here; DeletePub_cpt_item_property removes those.
            string sql = "Delete from Pub_cpt_item where ID =?";
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(id, default, default, default);
            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }

        //属性===================

        /// <summary>
        /// 获取 孙属性
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  string[] Getpub_cpt_item(int id)
        {
            // Looks up one item by its ID and returns {ID, itemName, Description} from the first
            // row, or null when the query fails or finds nothing.
            string sql = "Select * From Pub_cpt_item where ID =?";
            Collection coll = new Collection();
            string[] properties = new string[3];
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                SqlPublicModule.g_db.SqlParameters.Add(id, default, default, default);
            }

            if (SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds, ""))
            {
                if (ds.Tables[0].Rows.Count == 0)
                {
                    ds.Dispose();
                    ds = null;
                    return null;
                }
                else
                {
                    // Each column goes through ToString, so a DBNull description becomes an empty
                    // string rather than null.
                    properties[0] = ds.Tables[0].Rows[0]["ID"].ToString();
                    properties[1] = ds.Tables[0].Rows[0]["itemName"].ToString();
                    properties[2] = ds.Tables[0].Rows[0]["Description"].ToString();
                    ds.Dispose();
                    ds = null;
                    return properties;
                }
            }
            return null;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  string[] Getpub_cpt_item(string name)
        {
            // Works like the ID overload but matches on ItemName. If several items share the name,
            // only the first row returned is used.
            string sql = "Select * From Pub_cpt_item where ItemName =?";
            Collection coll = new Collection();
            string[] properties = new string[3];
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
            }

            if (SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds, ""))
            {
                if (ds.Tables[0].Rows.Count == 0)
                {
                    ds.Dispose();
                    ds = null;
                    return null;
                }
                else
                {
                    properties[0] = ds.Tables[0].Rows[0]["ID"].ToString();
                    properties[1] = ds.Tables[0].Rows[0]["itemName"].ToString();
                    properties[2] = ds.Tables[0].Rows[0]["Description"].ToString();
                    ds.Dispose();
                    ds = null;
                    return properties;
                }
            }
            return null;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void InsertPub_cpt_item_property(int pid, string name, string value)
        {
            // id sql
            int id = DBOperationClass.GetTableNextID("Pub_cpt_item_property");
            // The five values are parent id, new property ID, name, value and a zero, in that
            // order. The ID comes from GetTableNextID for the property table.
            string sql = "Insert into Pub_cpt_item_property Values(?,?,?,?,?)";
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                SqlPublicModule.g_db.SqlParameters.Add(pid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(id, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(value, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(0, default, default, default);
            }

            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void UpdatePub_cpt_item_property(string value, int pid, string name)
        {
            string sql = "Update Pub_cpt_item_property Set value =? where ParentItemID=? and Name=?";
            SqlPublicModule.g_db.SqlParameters.Clear();
            // CompareString treats null and "" as equal, so a null value is stored as an empty
            // string instead of being passed as a null parameter.
            if (Operators.CompareString(value, default, false) == 0)
                value = "";
            {
                // Value goes first, then parent id and name, matching Set value=? followed by the
                // two where placeholders.
                SqlPublicModule.g_db.SqlParameters.Add(value, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(pid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
            }

            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void UpdateIns_cpt_item_property(string value, int pid, string name)
        {
            // Runs the same statement on the same table as UpdatePub_cpt_item_property, with the
            // same null-to-empty handling, so both methods give identical results.
            string sql = "Update Pub_cpt_item_property Set value =? where ParentItemID=? and Name=?";
            SqlPublicModule.g_db.SqlParameters.Clear();
            if (Operators.CompareString(value, default, false) == 0)
                value = "";
            {
                SqlPublicModule.g_db.SqlParameters.Add(value, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(pid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
            }

            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }

        //此方法删除父类下特定属性  用于逻辑表重建
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void DeletePub_cpt_item_property(int pid, string name = null)
        {
            string sql;
            // A null name widens the delete to every property of the parent. A non-null name,
            // including "", removes only properties with that exact name.
            if (name is object)
            {
                sql = "Delete from Pub_cpt_item_property where ParentItemID =? and Name =?";
            }
            else
            {
                sql = "Delete from Pub_cpt_item_property where ParentItemID =?";
            }
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(pid, default, default, default);
            // The name parameter is added only when the SQL has a second placeholder, keeping the
            // number of values equal to the number of ?s.
            if (name is object)
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
            SqlPublicModule.g_db.ExecSQLPara(sql, true, "", CommandType.Text);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static  int GetNextPub_cpt_itemStuf(string pre)
        {
            DataSet ds = default;
            string sql = "select ItemName from Pub_cpt_item where ItemName like ?";
            SqlPublicModule.g_db.SqlParameters.Clear();
            // The pattern pre + "%" matches every name that starts with the prefix; "Room" matches
            // "Room1", "Room12" and "RoomA".
            SqlPublicModule.g_db.SqlParameters.Add(pre + "%", default, default, default);
            // A failed query and an empty result both give 1, so the first generated name for a
            // prefix ends in 1.
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds, ""))
                return 1; // 如果项目为新建 直接返回1
            if (ds.Tables[0].Rows.Count == 0)
                return 1;
            // 自动增加第一次为1
            int i;
            DataRow row;
            int n;
            ArrayList arr;
            int maxID;
            i = 0;

            // 清空数组
            arr = new ArrayList();

            // 封装数组
            {
                var withBlock = ds.Tables[0].Rows;
                foreach (DataRow currentRow in withBlock)
                {
                    row = currentRow;
                    n = 0;
                    // Replace removes every occurrence of pre, not only the leading one, and what
                    // remains must be numeric to count. "RoomA" leaves "A" and is skipped.
                    string suffix = Conversions.ToString(row["ItemName"]).Replace(pre, "");
                    if (Information.IsNumeric(suffix))
                        n = Conversions.ToInteger(suffix);
                    else
                    {
                        continue;
                    }
                    arr.Add(n);
                }
            }
            // 排序取最大选项
            if (arr.Count == 0)
                return 1;
            // Trace: names "Room1", "Room3" and "RoomA" give arr {1, 3}, maxID 3 and a return
            // value of 4. Gaps such as a missing "Room2" are never reused.
            maxID = 0;
            var loopTo1 = checked(arr.Count - 1);
            for (i = 0; i <= loopTo1; i++)
            {
                if (Conversions.ToInteger(arr[i]) > maxID)
                {
                    maxID = Conversions.ToInteger(arr[i]);
                }
            }

            if (ds is object)
            {
                ds.Dispose();
                ds = null;
            }
            // checked makes a suffix of int.MaxValue throw OverflowException instead of wrapping
            // to a negative number.
            return checked(maxID + 1);
        }

        // 删除房间属性
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  void DeleteRoom(Document doc, int id, bool bDeleteDBO = false)
        {
            var floorList = new List<string>();
            // The list is passed by ref to GetLay_cpt_property with the room id and the key
            // "floors". Its entries are then parsed as integer Revit element ids.
            GetLay_cpt_property(id, "floors", ref floorList);
            if (floorList.Count != 0)
            {
                foreach (string floorId in floorList)
                {
                    {
                        // Conversions.ToInteger throws on text that is not a number, which stops
                        // the deletion part way through the groups.
                        var elementId = new ElementId(Conversions.ToInteger(floorId));
                        // GetElement returns null for an id no longer in the document. Such
                        // elements are skipped while their database records can still be cleared.
                        Autodesk.Revit.DB.Element element = doc.GetElement(elementId);
                        if (element is object)
                        {
                            // Deleting from a Revit document needs an open transaction, so the
                            // caller must start one before calling DeleteRoom.
                            doc.Delete(element.Id);
                        }
                        // With bDeleteDBO false only the model elements are removed; each
                        // element's property record stays in the database.
                        if (bDeleteDBO)
                        {
                            DeleteLay_cpt_property(Conversions.ToInteger(floorId));
                        }
                    }
                }
            }

            // 墙
            var wallList = new List<string>();
            // Walls, doors, windows and pens repeat the floor steps with their own keys. All five
            // groups run in this order before the room's own record is deleted.
            GetLay_cpt_property(id, "rm_walls", ref wallList);
            if (wallList.Count != 0)
            {
                foreach (string wallId in wallList)
                {
                    {
                        var elementId = new ElementId(Conversions.ToInteger(wallId));
                        Autodesk.Revit.DB.Element element = doc.GetElement(elementId);
                        if (element is object)
                        {
                            doc.Delete(element.Id);
                        }
                        if (bDeleteDBO)
                        {
                            DeleteLay_cpt_property(Conversions.ToInteger(wallId));
                        }
                    }
                }
            }

            // 门
            var doorList = new List<string>();
            // Door ids are read under the key "rm_doors" and handled exactly like floors and
            // walls.
            GetLay_cpt_property(id, "rm_doors", ref doorList);
            if (doorList.Count != 0)
            {
                foreach (string doorId in doorList)
                {
                    {
                        var elementId = new ElementId(Conversions.ToInteger(doorId));
                        Autodesk.Revit.DB.Element element = doc.GetElement(elementId);
                        if (element is object)
                        {
                            doc.Delete(element.Id);
                        }
                        if (bDeleteDBO)
                        {
                            DeleteLay_cpt_property(Conversions.ToInteger(doorId));
                        }
                    }
                }
            }

            // 窗
            var windowList = new List<string>();
            // Window ids are read under the key "rm_windows"; a missing element still lets its
            // record be removed when bDeleteDBO is true.
            GetLay_cpt_property(id, "rm_windows", ref windowList);
            if (windowList.Count != 0)
            {
                foreach (string windowId in windowList)
                {
                    {
                        var elementId = new ElementId(Conversions.ToInteger(windowId));
                        Autodesk.Revit.DB.Element element = doc.GetElement(elementId);
                        if (element is object)
                        {
                            doc.Delete(element.Id);
                        }
                        if (bDeleteDBO)
                        {
                            DeleteLay_cpt_property(Conversions.ToInteger(windowId));
                        }
                    }
                }
            }

            // 笔刷
            var penList = new List<string>();
            // Pen ids are read under the key "rm_pens", the last group handled before the room
            // record.
            GetLay_cpt_property(id, "rm_pens", ref penList);
            if (penList.Count != 0)
            {
                foreach (string penId in penList)
                {
                    {
                        var elementId = new ElementId(Conversions.ToInteger(penId));
                        Autodesk.Revit.DB.Element element = doc.GetElement(elementId);
                        if (element is object)
                        {
                            doc.Delete(element.Id);
                        }
                        if (bDeleteDBO)
                        {
                            DeleteLay_cpt_property(Conversions.ToInteger(penId));
                        }
                    }
                }
            }

            // 房间
            DeleteLay_cpt_property(id);
        }

        /// <summary>
        /// 获得填充族名
        /// </summary>
        /// <param name="eleId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  string Getpub_cpt_ClassName(int eleId)
        {
            // Joins item to class through ClassId and filters on the item's RevitId, so the
            // returned name is that of the class the element's item belongs to.
            string sql = "Select Pub_cpt_class.ClassName From Pub_cpt_class,Pub_cpt_item where Pub_cpt_class.id = Pub_cpt_item.ClassId and pub_cpt_item.RevitId=?";
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(eleId, default, default, default);
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return null;
            // If no item has this RevitId, null is returned. When several rows match, the first
            // one is used.
            if (ds.Tables[0].Rows.Count == 0)
                return null;
            return ds.Tables[0].Rows[0]["ClassName"].ToString();
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  int GetFloorNumByEle(Document doc, Autodesk.Revit.DB.Element elem)
        {
            // The element's Name is the key into floor_type.type, and show_order of the first
            // match is returned. A return of 0 means either no match or a failed query.
            string name = elem.Name.ToString();
            string sql = "select show_order from [floor_type] where type=?";
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
            DataSet ds = default;
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return 0;
            if (ds.Tables[0].Rows.Count > 0)
            {
                return Conversions.ToInteger(ds.Tables[0].Rows[0][0]);
            }

            return 0;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  string GetTypeNameBy(int pid)
        {
            // Returns the Type text for a Type_ID, or null when there is no row or the query
            // fails.
            string sql = "select Type from floor_type where Type_ID=?";
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(pid, default, default, default);
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return null;
            string name;
            {
                var withBlock = ds.Tables[0];
                if (withBlock.Rows.Count > 0)
                    name = ds.Tables[0].Rows[0][0].ToString();
                else
                {
                    name = null;
                }
            }
            return name;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  string GetTypeNameByName(string typename)
        {
            // The query filters on Type itself, so the result is either the stored spelling of
            // typename or null. This makes the method a check for whether the type exists.
            string sql = "select Type from floor_type where Type=?";
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(typename, default, default, default);

            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return null;
            string name;
            {
                var withBlock = ds.Tables[0];
                if (withBlock.Rows.Count > 0)
                    name = ds.Tables[0].Rows[0][0].ToString();
                else
                {
                    name = null;
                }
            }
            return name;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  ElementId GetLevelId(Document doc, int floorNum)
        {
            // Maps a floor number to the RevitId stored for that floor and wraps it in an
            // ElementId. Null is returned when the number is unknown or the query fails, so
            // callers must test it before use.
            string sql = "select RevitId from floor where floor_num=?";
            DataSet ds = default;
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(floorNum, default, default, default);
            ElementId id = null;
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return id;
            {
                var withBlock = ds.Tables[0];
                if (withBlock.Rows.Count > 0)
                    id = new ElementId(Conversions.ToInteger(ds.Tables[0].Rows[0][0]));
                else
                {
                    id = null;
                }
            }
            return id;
        }

        // -----------------------------------公共表  以及公共表字段方法--------------------------

        /// <summary>    /// ''' 域表 以RevitId为 依次增加ID 单分中父域插入 都不采用BuildInCategory 直接为自定义类名    ///     ''' </summary>    /// <param name="name"></param>    /// <param name="RevitName"></param>    ///     
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  int ClassNameInsert_cpt_item(string name, string ClassName, int RevitId)
        {
            // The class row is found by ClassName. The method returns 0 when the class is missing,
            // when the query fails, and when the insert fails, so callers treat 0 as failure.
            string sql = "select ID,ClassName from pub_cpt_class  where ClassName=?";
            DataSet ds = new DataSet();
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(ClassName, default, default, default);
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return 0;
            if (ds.Tables[0].Rows.Count == 0)
                return 0;
            int Classid = Conversions.ToInteger(ds.Tables[0].Rows[0][0]);
            // The new ID is max(ID)+1 over the whole table, while the order id is requested for
            // this class only.
            int id = GetNextPub_cpt_itemId();
            int orderid = GetNextPub_cpt_itemOrderid(Classid);
            string sql2 = "Insert into Pub_cpt_item Values(?,?,?,?,?,?,?)";
            // 1科目 2项目 3工程 子工程是 数据库类别 1 以上都是自定义类别
            SqlPublicModule.g_db.SqlParameters.Clear();
            {
                // Seven values in placeholder order: class id, new ID, name twice, class id again,
                // order id and RevitId.
                SqlPublicModule.g_db.SqlParameters.Add(Classid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(id, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(name, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(Classid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(orderid, default, default, default);
                SqlPublicModule.g_db.SqlParameters.Add(RevitId, default, default, default);
            }

            if (!SqlPublicModule.g_db.ExecSQLPara(sql2, true))
                return 0;
            // Returns the new item ID only after the insert reports success.
            return id;
        }

        /// <summary>
        /// 获取pub_cpt_item的最大id
        /// </summary>
        /// <returns>返回最大的id最大的id值+1</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  int GetNextPub_cpt_itemId()
        {
            DataSet ds = null;
            string sql = "";
            // Worked values: max(ID) 41 returns 42, an empty table returns 1, and a failed query
            // returns 0, which cannot serve as a new ID.
            sql = "select max(ID) from pub_cpt_item";
            SqlPublicModule.g_db.SqlParameters.Clear();
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds, "未找到项数据，造价管理项目可能不存在。"))
                return 0;
            // max over zero rows still yields one row whose single value is DBNull, so reading
            // Rows[0] here does not fail on an empty table.
            if (Convert.IsDBNull(RuntimeHelpers.GetObjectValue(ds.Tables[0].Rows[0][0])))
                return 1;
            return checked(Conversions.ToInteger(ds.Tables[0].Rows[0][0]) + 1);
        }

        /// <summary>
        /// 获得ID
        /// </summary>
        /// <param name="RevitId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static  int GetPub_cpt_ItemId(int RevitId)
        {
            DataSet ds = null;
            string sql = "";
            // Returns the ID of the first item carrying this RevitId, or 0 when none exists or the
            // query fails.
            sql = "select ID from pub_cpt_item where RevitId =?";
            ds = new DataSet();
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(RevitId, default, default, default);
            if (!SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds))
                return 0;
            if (ds.Tables[0].Rows.Count == 0)
                return 0;
            return Conversions.ToInteger(ds.Tables[0].Rows[0]["ID"]);
        }
    }
}

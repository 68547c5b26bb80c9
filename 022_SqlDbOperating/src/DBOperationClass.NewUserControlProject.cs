// DBOperationClass.GetPub_cpt_ItemId(RevitId, name, ClassName), called by 045 (ChangeElemTypeFrm, RefreshDatas),
// 015, 031 and 058 after an element type is given a class: written from its callers. The item of the Revit type in
// that class, added to pub_cpt_item (ClassNameInsert_cpt_item) when it isn't there yet.
using System.Data;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace SqlDbOperating
{
    public partial class DBOperationClass
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetPub_cpt_ItemId(int RevitId, string name, string ClassName)
        {
            string sql = "Select Pub_cpt_item.ID From Pub_cpt_class,Pub_cpt_item where Pub_cpt_class.id = Pub_cpt_item.ClassId and pub_cpt_item.RevitId=? and Pub_cpt_class.ClassName=?";
            DataSet ds = new DataSet();
            SqlPublicModule.g_db.SqlParameters.Clear();
            SqlPublicModule.g_db.SqlParameters.Add(RevitId, default, default, default);
            SqlPublicModule.g_db.SqlParameters.Add(ClassName, default, default, default);
            if (SqlPublicModule.g_db.QueryInterfacePara(sql, ref ds) && ds.Tables[0].Rows.Count > 0)
                return Conversions.ToInteger(ds.Tables[0].Rows[0][0]);
            return ClassNameInsert_cpt_item(name, ClassName, RevitId);
        }
    }
}

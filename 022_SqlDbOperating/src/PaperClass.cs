namespace SqlDbOperating
{
    /// <summary>
    /// Sheets and floors of the project (paper ids, floor ranges and heights): the add-in reads them under
    /// this name; they are the CAD library's (Func.PaperClass) over the same project database.
    /// </summary>
    public class PaperClass : Func.PaperClass
    {
        /// <summary>The floor's 楼地面 elevation from the add-in's project database (the form the add-in calls).</summary>
        public static float GetfloorLDMBG(int floorNum) => GetfloorLDMBG(SqlPublicModule.g_db, floorNum);
    }
}

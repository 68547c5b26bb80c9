using SqlDB;

namespace SqlDbOperating
{
    /// <summary>初始化: hands the add-in's operations the logged-in project database (009 TestDocument).</summary>
    public class InitClass
    {
        public void Init(DbClass db)
        {
            SqlPublicModule.g_db = db;
        }
    }
}

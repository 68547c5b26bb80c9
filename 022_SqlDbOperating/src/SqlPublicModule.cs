using SqlDB;

namespace SqlDbOperating
{
    public static class SqlPublicModule
    {
        /// <summary>
        /// Null until assigned; every part of the add-in shares this instance.
        /// </summary>
        public static DbClass g_db;
    }
}

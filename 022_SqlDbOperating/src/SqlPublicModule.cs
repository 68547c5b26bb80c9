using SqlDB;

namespace SqlDbOperating
{
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    public static class SqlPublicModule
    {
        /// <summary>
        /// Null until assigned; every part of the add-in shares this instance. It is the one project
        /// database that Func's helpers (which DBOperationClass hands on to) read as well.
        /// </summary>
        public static DbClass g_db { get => Func.PubModule.g_db; set => Func.PubModule.g_db = value; }
    }
}

using System.Linq.Expressions;

namespace FENLALIO.Model
{
    #region 分页类
    /// <summary>
    /// 分页信息
    /// </summary>
    public class PageInfo
    {
        private int _currentpage;
        private int _pagesize;
        /// <summary>
        /// Nothing here derives PageCount from RecordCount and PageSize, so whoever fills this in
        /// must keep them consistent. For example, 45 records at 10 per page gives 5 pages.
        /// </summary>
        private int _pagecount;
        private int _recordcount;

        /// <summary>
        /// 当前页码
        /// </summary>
        public int CurrentPage { get; set; }


        /// <summary>
        /// 每页数量
        /// </summary>
        public int PageSize { get; set; }


        /// <summary>
        /// 总页数
        /// </summary>
        public int PageCount { get; set; }


        /// <summary>
        /// 记录数
        /// </summary>
        public int RecordCount { get; set; }

    }
    #endregion

}

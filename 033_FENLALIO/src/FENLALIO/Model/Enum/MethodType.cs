using System;

namespace FENLALIO.Model.Enum
{
    /// <summary>
    /// 请求方式
    /// </summary>
    public enum MethodType
    {
        /// <summary>
        /// 以GET方式请求
        /// </summary>
        GET,
        /// <summary>
        /// 以POST方式请求
        /// </summary>
        POST
    }
}

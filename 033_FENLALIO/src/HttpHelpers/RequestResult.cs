using System;

namespace HttpHelpers
{
    /// <summary>
    /// API请求返回实体
    /// </summary>
    public class RequestResult : IDisposable
    {
        private bool disposedValue;
        /// <summary>
        /// 接口请求是否成功
        /// </summary>
        public bool IsSuccess { get; set; }

        /// <summary>
        /// 接口请求返回结果
        /// </summary>
        public string Result { get; set; }

        /// <summary>
        /// IsSucess失败时返回对象
        /// </summary>
        public string Message { get; set; }



        #region 析构函数执行资源释放
        /// <summary>
        /// 请求响应体
        /// 核心处理方式为自定义析构函数中声明释放对象、基类析构
        /// </summary>
        /// <param name="isSuccess">接口请求是否成功</param>
        /// <param name="result">接口请求返回结果</param>
        /// <param name="message">请求失败返回对象</param>
        /// <returns></returns>
    
        public RequestResult(bool isSuccess = false, string result = "", string message = "")
        {
            IsSuccess = isSuccess;
            Result = result;
            Message = message;
        }
        #endregion

        #region IDisposable接口实现
        #region 非托管资源释放
        /// <summary>
        /// 非托管资源释放
        /// </summary>
        public void Dispose()
        {
            ///将当前对象标记可释放
            Dispose(true);
            ///告知GC不要重复释放当前对象on the finalization queue
            GC.SuppressFinalize(this);
        }
        #endregion

        #region 托管资源释放
        /// <summary>
        /// 托管资源释放
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            // Holds no resources. Dispose only sets the flag, and repeated calls are harmless.
            if (!disposedValue) { }

            this.disposedValue = true;
        }
        #endregion
        #endregion
    }
}

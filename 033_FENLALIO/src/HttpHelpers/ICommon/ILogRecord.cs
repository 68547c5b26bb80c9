namespace HttpHelpers.ICommon
{
    /// <summary>
    /// 日志记录接口
    /// </summary>
    interface ILogRecord
    {
        /// <summary>
         /// 是否开启记录
         /// </summary>
        bool IsOpen { get; set; }

        /// <summary>
        /// 写入
        /// </summary>
        /// <param name="LogPath">日志保存路径</param>
        /// <param name="msg">日志内容</param>
        void Writer(string LogPath, string msg);
    }
}

using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// 換取Token API model
    /// </summary>
    public class ExchangeTokenModel
    {
        /// <summary>
        /// 狀態碼
        /// </summary>
        public int Status { get; set; }
        /// <summary>
        /// LogId
        /// </summary>
        public string LogId { get; set; }
        /// <summary>
        /// MESSAGE
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// 伺服器日期
        /// </summary>
        public DateTime ServerTime { get; set; }
        /// <summary>
        /// 回傳資料
        /// </summary>
        public ExchangeTokenData Data { get; set; }
    }
    /// <summary>
    /// 回傳資料
    /// </summary>
    public class ExchangeTokenData
    {
        /// <summary>
        /// 使用者資訊
        /// </summary>
        public ExchangeToken_UserInfo userInfo { get; set; }
        /// <summary>
        /// Token
        /// </summary>
        public string token { get; set; }
    }
}

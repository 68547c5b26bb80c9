using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.NetworkInformation;
using FENLALIO.ICommon;
using FENLALIO.Model;
using HttpHelpers;
using Newtonsoft.Json;

namespace FENLALIO
{
    /// <summary>
    /// 用户中心接口: client of the account and licence server. It signs in, reads the account
    /// (ApplyInfo) and its licensed specialties with their end dates, checks that the session is still
    /// the one online, signs out, gives the pay pages, and lists and downloads the account's files.
    /// The base address, communication key id and key come from the caller (LockClass reads them from
    /// its settings). Each call is base address + "/v1/UcSys/" + the method's name, with TokenID,
    /// commKeyID, SignPwd and the call's own values in the query (Login posts the UserLogin as JSON);
    /// each reply is JSON with a State whose ReturnCode is 1 when the server did what was asked. Any
    /// other reply, or none, is a refusal: no token, no account, no specialty, no file.
    /// </summary>
    public sealed class UcSysAPI : IOnlineFamily
    {
        /// <summary>ReturnCode of a reply that did what was asked</summary>
        private const int ReturnOK = 1;

        private readonly string _baseUrl;
        private readonly string _keyId;
        private readonly string _key;
        private string _userName;

        /// <summary>The fields of the account replies; each reply fills the ones it is about.</summary>
        private sealed class UcSysJson
        {
            public State State { get; set; }
            public string TokenID { get; set; }
            public UserInfo UserInfo { get; set; }
            public string Url { get; set; }
        }

        public UcSysAPI(string url, string keyId, string key)
        {
            _baseUrl = (url ?? "").TrimEnd('/');
            _keyId = keyId;
            _key = key;
        }

        /// <summary>
        /// 登录令牌: given by the server at sign-in, or set back from a saved token; the server still
        /// checks it on every call.
        /// </summary>
        public string TokenID { get; set; }

        public bool IsTokenID
        {
            get { return !string.IsNullOrEmpty(TokenID); }
        }

        /// <summary>Whether this machine has a network connection.</summary>
        public bool IsNetworking
        {
            get { return NetworkInterface.GetIsNetworkAvailable(); }
        }

        /// <summary>The name the session signed in with; empty before a sign-in.</summary>
        public string GetUserName()
        {
            return _userName ?? string.Empty;
        }

        #region 账户

        /// <summary>
        /// Signs in. On success the session takes the server's token; on a refusal msg holds the
        /// server's reason and the token stays as it was.
        /// </summary>
        public bool IsLoginResult(string userName, string pwd, ref string msg)
        {
            var body = JsonHelper.SerializeObject(new UserLogin(userName, pwd, 0, 0, DateTime.Now));
            var reply = Request<UcSysJson>("Login", null, body, out msg);
            if (reply == null || string.IsNullOrEmpty(reply.TokenID))
                return false;
            TokenID = reply.TokenID;
            _userName = userName;
            return true;
        }

        /// <summary>The account behind the token; Nothing when the server does not know it.</summary>
        public ApplyInfo GetBackUserApplyInfo(string tokenId)
        {
            string msg;
            var reply = Request<tbSysUserExperienceApplyJson>("GetBackUserApplyInfo", tokenId, null, out msg);
            return reply?.ApplyInfo;
        }

        /// <summary>Whether the token is still the session online (not signed in elsewhere).</summary>
        public bool UseOnLine(string tokenId = null)
        {
            string msg;
            return Request<UcSysJson>("UseOnLine", tokenId ?? TokenID, null, out msg) != null;
        }

        /// <summary>Signs the token out; the session forgets it when it is its own.</summary>
        public bool UserLoginOut(string tokenId = null)
        {
            tokenId = tokenId ?? TokenID;
            string msg;
            var done = Request<UcSysJson>("UserLoginOut", tokenId, null, out msg) != null;
            if (done && tokenId == TokenID)
                TokenID = null;
            return done;
        }

        #endregion

        #region 专业

        /// <summary>The account's specialties with their dates; empty when the server gives none.</summary>
        public List<SpecialtyInfo> GetSpecialtyList()
        {
            string msg;
            var reply = Request<UcSysJson>("GetSpecialtyList", TokenID, null, out msg);
            return reply?.UserInfo?.SpecialtyList ?? new List<SpecialtyInfo>();
        }

        /// <summary>
        /// True while the specialty (its code as text) is in the list and its end date (OverdueTime)
        /// is today or later, that is, while it may be used.
        /// </summary>
        public bool IsSpecialtyOverdue(string specialtyId, List<SpecialtyInfo> list)
        {
            if (list == null)
                return false;
            return list.Any(x => x != null && x.SpecialtyID == specialtyId && InDate(x));
        }

        public bool IsSpecialtyOverdue(SpecialtyType type)
        {
            return IsSpecialtyOverdue(((int)type).ToString(), GetSpecialtyList());
        }

        /// <summary>True while at least one specialty of the list may be used.</summary>
        public bool IsAllSpecialtyOverdue(List<SpecialtyInfo> list)
        {
            return list != null && list.Any(x => x != null && InDate(x));
        }

        /// <summary>True while the account has a specialty it may use.</summary>
        public bool IsHasUsableSpecialty()
        {
            return IsAllSpecialtyOverdue(GetSpecialtyList());
        }

        private static bool InDate(SpecialtyInfo info)
        {
            DateTime end;
            return DateTime.TryParse(info.OverdueTime, out end) && end.Date >= DateTime.Now.Date;
        }

        #endregion

        #region 购买

        /// <summary>The server's page for buying the member version; empty when it gives none.</summary>
        public string GetPayPageHttpsUrl()
        {
            string msg;
            return Request<UcSysJson>("GetPayPageHttpsUrl", TokenID, null, out msg)?.Url ?? string.Empty;
        }

        /// <summary>The server's page of the account's orders; empty when it gives none.</summary>
        public string GetMyPayOrderHttpsUrl()
        {
            string msg;
            return Request<UcSysJson>("GetMyPayOrderHttpsUrl", TokenID, null, out msg)?.Url ?? string.Empty;
        }

        #endregion

        #region 在线资料库

        /// <summary>The account's folders; Nothing when the server gives none.</summary>
        public List<FileDirectory> GetUserDirectoryList()
        {
            string msg;
            return Request<UserDirectoryListJosn>("GetUserDirectoryList", TokenID, null, out msg)?.DirectoryList;
        }

        /// <summary>One page of the files and folders under a folder; Nothing when the server gives none.</summary>
        public FilePage GetFileDirectoryList(string keyWord, string fileDirectoryParentID, int currentPage = 1, int pageSize = 20, params object[] param)
        {
            var query = new Dictionary<string, object>
            {
                { "keyWord", keyWord },
                { "fileDirectoryParentID", fileDirectoryParentID },
                { "currentPage", currentPage },
                { "pageSize", pageSize }
            };
            string msg;
            var reply = Request<FileDirectoryListJosn>("GetFileDirectoryList", TokenID, null, out msg, query);
            if (reply == null)
                return null;
            return new FilePage { FileList = reply.FileList, PageInfo = reply.PageInfo };
        }

        /// <summary>The file's details with its download link; Nothing when the server gives none.</summary>
        public FileDetail GetDownloadFileInfo(string fileID)
        {
            string msg;
            var query = new Dictionary<string, object> { { "fileID", fileID } };
            return Request<DownFileJson>("GetDownloadFileInfo", TokenID, null, out msg, query)?.FileDetail;
        }

        /// <summary>Saves the file to fileSave through its download link; False when there is none.</summary>
        public bool DownloadFile(string fileId, string fileSave)
        {
            var info = GetDownloadFileInfo(fileId);
            var url = info?.TempDownUrl ?? info?.FileUrl;
            if (string.IsNullOrEmpty(url))
                return false;
            var result = HttpHelperClient.HttpHelperClientInstance.DowloadFile(url, fileSave);
            return result != null && result.IsSuccess;
        }

        #endregion

        /// <summary>
        /// One call to the server. A call that needs a session is not sent without a token. The reply
        /// counts only when its State says done; otherwise (or with no reply) it gives Nothing and msg
        /// the reason.
        /// </summary>
        private T Request<T>(string method, string tokenId, string jsonBody, out string msg, Dictionary<string, object> query = null) where T : class
        {
            msg = "请求异常";
            if (jsonBody == null && string.IsNullOrEmpty(tokenId))
            {
                msg = "未登录";
                return null;
            }
            var parameters = new Dictionary<string, object>
            {
                { "TokenID", tokenId }, { "commKeyID", _keyId }, { "SignPwd", _key }
            };
            if (query != null)
                foreach (var item in query)
                    parameters.Add(item.Key, item.Value);
            foreach (var key in parameters.Keys.ToList())
                parameters[key] = Uri.EscapeDataString(Convert.ToString(parameters[key]) ?? "");
            var url = _baseUrl + "/v1/UcSys/" + method;
            RequestResult result;
            try
            {
                var client = HttpHelperClient.HttpHelperClientInstance;
                result = jsonBody == null
                    ? client.Request_Params(url, null, parameters)
                    : client.Request_Body_Json(url + client.ParameterStr(parameters), null, jsonBody);
            }
            catch (Exception ex)
            {
                msg = ex.Message;
                return null;
            }
            if (result == null || !result.IsSuccess)
            {
                msg = result?.Message ?? msg;
                return null;
            }
            T reply;
            State state;
            try
            {
                reply = JsonConvert.DeserializeObject<T>(result.Result);
                state = JsonConvert.DeserializeObject<UcSysJson>(result.Result)?.State;
            }
            catch (JsonException ex)
            {
                msg = ex.Message;
                return null;
            }
            msg = state?.ReturnInfo ?? msg;
            return state != null && state.ReturnCode == ReturnOK ? reply : null;
        }
    }
}

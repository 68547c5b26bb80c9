/*
 * Talks to a remote rule-library web API and to a file server. CXUserCenter must run first: it
 * stores the current user model and the communication key, and every later rule call reads
 * _currentUser.TokenID, SignPwd and _commKeyId to build its query string. Each request builds a
 * path, adds the base URL through GetUrl and sends the fixed headers from GetWebHeadDic through a
 * new HttpHelperClient. It then reads a JSON envelope whose IsSuccess flag (rule calls) or Success
 * flag (file calls) decides whether the Message or Data payload is turned into a model.
 * DownloadFile and MultipartUpload both first ask FileExists whether the server already holds a
 * file with the given MD5.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization.Json;
using System.IO;
using System.Web;
using System.Net;
using FENLALIO.Model;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Web.Script.Serialization;
using System.Windows.Forms;
using Newtonsoft.Json;

using Newtonsoft.Json.Serialization;
using System.Linq;

namespace FENLALIO.APICode
{
    /// <summary>
    /// URL get/post调用
    /// </summary>
    public class YunRuleAPI
    {
        /// <summary>
        /// Set once by the constructor; GetUrl puts it in front of every relative path.
        /// </summary>
        private string _baseUrl;
        /// <summary>
        /// Set by CXUserCenter and sent as commKeyId on each rule request.
        /// </summary>
        private string _commKeyId;
        /// <summary>
        /// Null until CXUserCenter runs, and set back to null when a login check fails.
        /// </summary>
        private CurrentUserModel _currentUser;

        public CurrentUserModel CurreUser
        {
            get { return _currentUser; }
        }

        /// <summary>
        /// Gives null when nobody is logged in, instead of throwing.
        /// </summary>
        public string TokenID
        {
            get { return _currentUser != null ? _currentUser.TokenID : null; }
        }


        /// <summary>
        /// Each read builds a new client with an empty cookie container, so no cookies carry from
        /// one request to the next; methods read it once per request.
        /// </summary>
        private HttpHelpers.HttpHelperClient HClient
        {
            get
            {
                var cookies = new CookieContainer();

                var httpClient = new HttpHelpers.HttpHelperClient(cookies);

                return httpClient;
            }
        }
        /// <summary>
        /// 合操作接口API
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        private string GetUrl(string url)
        {
            // Adds the base URL only when it is not already there. Example: base "B" and path
            // "/v1/x" give "B/v1/x", while "B/v1/x" is left as it is.
            if (!url.StartsWith(_baseUrl))
                url = _baseUrl + url;
            return url;
        }

        /// <summary>
        /// Adds the fixed client code and version headers plus Content-Type, which is
        /// form-url-encoded unless a caller passes another type.
        /// </summary>
        private Dictionary<string, string> GetWebHeadDic(string contentType= "application/x-www-form-urlencoded")
        {
            Dictionary<string, string> headDic = new Dictionary<string, string>();
            headDic.Add("YuYunClientCode", "QYGLRBZD");
            headDic.Add("YuYunClientVersion", "CXWXY1.1805.16.4072");
            headDic.Add("YuYunBaseVersion", "CXYY1.0.21.12");
            headDic.Add("Content-Type", contentType);

            return headDic;
        }

        public YunRuleAPI(string url)
        {
            _baseUrl = url;
        }

        /// <summary>
        /// 统一身份校验
        /// </summary>
        /// <param name="tokenId"></param>
        /// <param name="commKeyId"></param>
        /// <param name="signPwd"></param>
        /// <returns></returns>
        public bool CXUserCenter(string tokenId, string commKeyId, string signPwd)
        {
            // Token, key and password go straight into the query string of the check-login
            // request.
            string url = GetUrl("/v1/userinfo/checklogin");
            url = String.Format("{0}?token={1}&commKeyID={2}&signPassWord={3}", url, tokenId, commKeyId, signPwd);


            var httpHelperClient = HClient;

            Dictionary<string, string> headDic =  GetWebHeadDic();
            // Sent with an empty post body.
            var info = httpHelperClient.GetResponseStream(url, "", headDic) ;

            // The reply is read as a dynamic envelope; on success, Message holds the JSON of the
            // user model.
            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            CurrentUserModel model = null;
            if (resultData.IsSuccess)
                model = JsonConvert.DeserializeObject<CurrentUserModel>(resultData.Message.ToString());

            // Stored even when it is null, so a failed check clears any earlier login.
            _currentUser = model; 

            _commKeyId = commKeyId;

            // Returns true whenever no exception occurs, whatever IsSuccess held, so a caller
            // learns the outcome from CurreUser or TokenID being non-null.
            return true;
        }
        /// <summary>
        /// 获取当前
        /// </summary>
        /// <returns></returns>
        public CurrentUserModel GetCurrentUser()
        {
           return CurreUser;
        }


        /// <summary>
        /// 分页方式获取云规则库数据
        /// </summary>
        /// <param name="province">省份</param>
        /// <param name="ruleType">规则类型</param>
        /// <param name="major">科目</param>
        /// <param name="ruleName">按规则名称模糊查询</param>
        /// <param name="isAnnounce">如果true：为发布的规则库，如果false 为未发布的</param>
        /// <param name="PageIndex">页数</param>
        /// <param name="PageSize">每页显示数量，每页最大显示数，建议30页</param>
        /// <returns></returns>
        public RuleInfoPage RuleInfoList(string province, string ruleType, string major, string ruleName, bool isAnnounce, int PageIndex = 1, int PageSize = 30)
        {
            // String.Format writes isAnnounce as "True" or "False", and the token, key and signing
            // password are added after the filters.
            string method = "/v1/Announce/GetAnnounceInfo";
            string result = String.Format("{0}?TokenID={1}&province={2}&ruleType={3}&major={4}&ruleName={5}&isAnnounce={6}&PageIndex={7}&PageSize={8}&commKeyId={9}&SignPwd={10}",
                method
                , _currentUser.TokenID
                ,province ,ruleType,major,ruleName,isAnnounce,PageIndex,PageSize
                , _commKeyId, this.CurreUser.SignPwd);

            string url = GetUrl(result);

            var httpHelperClient = HClient;
            string postData = "";
            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, postData, headDic);

            RuleInfoPage page = new RuleInfoPage();
            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            // On success, the Message payload becomes the page; on failure, null is returned and
            // the empty page made above is dropped.
            if (resultData.IsSuccess)
            {
                page= JsonConvert.DeserializeObject<RuleInfoPage>(resultData.Message.ToString());
              
                return page;
            }

            return null;
        }

        /// <summary>
        /// Each filter list is serialized to JSON text and sent as one query value, and iType fills
        /// the isAnnounce slot.
        /// </summary>
        public RuleInfoPage RuleInfoList(List<string> provinceList, List<string> ruleTypeList, List<string> majorList, string ruleName, int iType, int PageIndex = 1, int PageSize = 30)
        {
            string strProvinceList = JsonHelper.SerializeObject(provinceList);
            string strRuleTypeList = JsonHelper.SerializeObject(ruleTypeList);
            string strMajorList = JsonHelper.SerializeObject(majorList);


            string method = "/v1/Announce/GetRuleTypeAnnounceInfo";
            string result = String.Format("{0}?TokenID={1}&province={2}&ruleType={3}&major={4}&ruleName={5}&isAnnounce={6}&PageIndex={7}&PageSize={8}&commKeyId={9}&SignPwd={10}",
                method
                , _currentUser.TokenID
                ,strProvinceList, strRuleTypeList, strMajorList, ruleName, iType, PageIndex, PageSize
                , _commKeyId, this.CurreUser.SignPwd);

            string url = GetUrl(result);

            var httpHelperClient = HClient;
            string postData = "";
            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, postData, headDic);

            RuleInfoPage page = new RuleInfoPage();
            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
            {
                page =  JsonConvert.DeserializeObject<RuleInfoPage>(resultData.Message.ToString());


                return page;
            }

            return null;
        }

        //未发布
        public RuleInfoPage UserPrevieRuleInfoList(List<string> provinceList, List<string> ruleTypeList, List<string> majorList, string ruleName, int iType, int PageIndex = 1, int PageSize = 30)
        {
            // Same query shape as the list overload above, sent to the endpoint for unpublished
            // rules.
            string strProvinceList = JsonHelper.SerializeObject(provinceList);
            string strRuleTypeList = JsonHelper.SerializeObject(ruleTypeList);
            string strMajorList = JsonHelper.SerializeObject(majorList);

            string method = "/v1/Announce/GetUserPrevieRuleInfo";
            string result = String.Format("{0}?TokenID={1}&province={2}&ruleType={3}&major={4}&ruleName={5}&isAnnounce={6}&PageIndex={7}&PageSize={8}&commKeyId={9}&SignPwd={10}",
                method
                , _currentUser.TokenID
                ,strProvinceList, strRuleTypeList, strMajorList, ruleName,iType, PageIndex, PageSize
                , _commKeyId, this.CurreUser.SignPwd);

            string url = GetUrl(result);

            var httpHelperClient = HClient;
            string postData = "";
            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, postData, headDic);

            RuleInfoPage page = new RuleInfoPage();
            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
            {
                page =  JsonConvert.DeserializeObject<RuleInfoPage>(resultData.Message.ToString());

                return page;
            }
            return null;
        }

        /// <summary>
        /// The placeholders are numbered out of order: {5} and {6} take PageIndex and PageSize, and
        /// {3} and {4} take the key and password. Unlike the other list calls, a failure returns an
        /// empty page, not null.
        /// </summary>
        public RuleInfoPage RuleInfoList(List<string> ids, int PageIndex = 1, int PageSize = 30)
        {
            string strIds = JsonHelper.SerializeObject(ids);

            string method = "/v1/Announce/GetRuleInfoByIds";
            string result = String.Format("{0}?TokenID={1}&ids={2}&PageIndex={5}&PageSize={6}&commKeyId={3}&SignPwd={4}"
                , method, _currentUser.TokenID, strIds, _commKeyId, this.CurreUser.SignPwd, PageIndex, PageSize);

            string url = GetUrl(result);

            var httpHelperClient = HClient;
            string postData = "";
            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, postData, headDic);

            RuleInfoPage page = new RuleInfoPage();
            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
            {
                page =  JsonConvert.DeserializeObject<RuleInfoPage>(resultData.Message.ToString());
                return page;
            }
            return page;
        }

        /// <summary>
        /// 分页方式获取云规则库数据 只支持一个省份获取
        /// </summary>
        /// <returns></returns>
        public RuleInfoPage UserRuleInfoList(int PageIndex = 1, int PageSize = 30)
        {
            // Placeholder {2} is used twice, so UserID and commKeyId both carry _commKeyId.
            // Example: key K, password P, page 1 of 30 gives
            // "?TokenID=…&PageIndex=1&PageSize=30&UserID=K&commKeyId=K&SignPwd=P".
            var method = "/v1/Announce/GetMyAnnounceInfo";

            var result = string.Format("{0}?TokenID={1}&PageIndex={4}&PageSize={5}&UserID={2}&commKeyId={2}&SignPwd={3}",
                method
                , _currentUser.TokenID
                , _commKeyId, this.CurreUser.SignPwd, PageIndex, PageSize);

            var url = GetUrl(result);

            var httpHelperClient = this.HClient;
            var postData = "";
            var headDic = GetWebHeadDic();
            var info = httpHelperClient.GetResponseStream(url, postData, headDic);

            var page = new RuleInfoPage();
            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
            {
                page = JsonConvert.DeserializeObject<RuleInfoPage>(resultData.Message.ToString());
                return page;
            }

            return null;
        }

        /// <summary>
        ///     获取规则表达式详情
        /// </summary>
        /// <param name="Id"></param>
        /// <returns></returns>
        public RuleInfoModel RuleInfo(string Id)
        {
            // Returns the rule model from Message, or null when IsSuccess is false.
            var method = "/v1/Announce/GetRuleFunction";
            var result = string.Format("{0}?Id={1}&commKeyId={2}&TokenID={3}&SignPwd={4}", method, Id, _commKeyId,
                _currentUser.TokenID, this.CurreUser.SignPwd);

            var url = GetUrl(result);

            var httpHelperClient = HClient;

            var postData = "";

            var headDic = GetWebHeadDic();

            var info = httpHelperClient.GetResponseStream(url, postData, headDic);

            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
                return
                    JsonConvert.DeserializeObject<RuleInfoModel>(resultData.Message
                        .ToString());

            return null;
        }
        /// <summary>
        /// 新增规则表达式
        /// </summary>
        /// <param name="m"></param>
        /// <returns></returns>
        public RuleInfoModel AddRuleInfo(RuleInfo m)
        {
            // The rule travels as a JSON body with the method given explicitly as "POST", while
            // the credentials stay in the query string.
            string method = "/v1/Announce/InsertRuleFunction";
            string result = String.Format("{0}?commKeyId={1}&TokenID={2}&SignPwd={3}"
                   , method, _commKeyId, _currentUser.TokenID, this.CurreUser.SignPwd);

            string url = GetUrl(result);

            var httpHelperClient = HClient;
            string postData = JsonHelper.SerializeObject(m);

            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, postData, headDic, "POST");


            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
            {
                return JsonConvert.DeserializeObject<RuleInfoModel>(resultData.Message.ToString());

            }
            return null;

        }

        /// <summary>
        /// 修改规则点的表达式
        /// </summary>
        /// <param name="m"></param>
        /// <returns></returns>
        public RuleInfoModel EditRuleInfo(RuleInfoModel m)
        {
            // Posts the model as JSON without naming a method, and reads the reply with
            // JavaScriptSerializer rather than Json.NET.
            string method = "/v1/Announce/UpdateRuleFunction";
            string result = String.Format("{0}?commKeyId={1}&TokenID={2}&SignPwd={3}"
                    , method , _commKeyId, _currentUser.TokenID, this.CurreUser.SignPwd);

            string url = GetUrl(result);

            var httpHelperClient = HClient;

            string postData = JsonHelper.SerializeObject(m);
            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, postData, headDic);

            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            if (resultData.IsSuccess)
            {
               return new JavaScriptSerializer().Deserialize<RuleInfoModel>(resultData.Message.ToString());

            }
            return null;
        }

        /// <summary>
        /// 修改公布状态
        /// </summary>
        /// <param name="Id"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public Tuple<bool,string> RuleInfoStatus(string Id, int status)
        {
            // Builds the query by concatenation and hands back both the success flag and the
            // Message text, so a caller also sees the server's reason on failure.
            string method = "/v1/Announce/UpdateAnnonceStatus";
            string result = method + "?Status=" + status + "&Id=" + Id + "&commKeyId=" + _commKeyId + "&TokenID=" + _currentUser.TokenID 
                        + "&SignPwd=" + this.CurreUser.SignPwd;

            string url = GetUrl(result);

            var httpHelperClient = HClient;

            Dictionary<string, string> headDic = GetWebHeadDic();
            string info = httpHelperClient.GetResponseStream(url, "", headDic);


            dynamic resultData = JsonConvert.DeserializeObject(info, typeof(object));

            return new Tuple<bool, string>((bool)resultData.IsSuccess, resultData.Message.ToString());
        }

        /// <summary>
        /// 获取文件下载地址文本
        /// </summary>
        /// <param name="md5"></param>
        /// <param name="pathFile"></param>
        /// <returns></returns>
        public bool DownloadFile(string md5, string pathFile)
        {
            // Flow: check that the file exists, ask the upload server for its list entry, unwrap
            // the reply, download the first entry's URL and write it to pathFile\md5.bin. Any
            // exception shows one message box and returns false.
            try  
            {
                // FileExists returns null for an unknown MD5, so reading IsSuccess here throws and
                // control goes to the catch below.
                if (!FileExists(md5).IsSuccess)
                {
                    return false;
                }
                //创建一个Web客户端实例   
                WebClient client = new WebClient();

                client.Headers.Add("If-Modified-Since", DateTime.Now.ToString("r", System.Globalization.DateTimeFormatInfo.InvariantInfo) + " GMT");

                var param = new UploadParameterType() { MD5 = md5 };

                // Joins the hex forms of the current ticks, DataBaseNumber, Number and three zeros
                // with no separators. Example: DataBaseNumber 10 and Number 255 give the ticks in
                // hex followed by "AFF000".
                param.OId = string.Format("{0:X}{1:X}{2:X}{3:X}{4:X}{5:X}",
                    DateTime.Now.Ticks,
                    _currentUser.DataBaseNumber,
                    _currentUser.Number,
                    0,
                    0,
                    0);

                param.TaskId = param.OId;

                // Here the bucket is the user's Token, while MultipartUpload uses TokenID.
                param.Bucket = _currentUser.Token;

                param.CommKeyID = _currentUser.CommunicationKeyID;//通讯id
                param.NumId = _currentUser.Number;
                param.DataBaseNumber = _currentUser.DataBaseNumber;
                param.SignPassWord = CurreUser.SignPwd;

                var result = JsonHelper.SerializeObject(param);
                // The list request goes to the user's own upload server, not to _baseUrl.
                string reqUrl = CurreUser.UploadServerPath + "/file/list";

                string contentType = "application/json";
                
                string fname = string.Format(@"{0}\{1}.bin", pathFile, md5);


                var httpHelperClient = this.HClient;

                var fileResult = httpHelperClient.MakeRequest(reqUrl, result, "POST", contentType,null,null,null);

                // Removes a CDATA wrapper so that only the JSON remains. Example:
                // "x<!CDATA[{..}]]>y" becomes "{..}".
                if (fileResult.Contains("<!CDATA[")&&fileResult.Contains("]]>"))
                {
                    int iStart = fileResult.IndexOf("<!CDATA[");
                    int iEnd = fileResult.IndexOf("]]>");

                    if (iStart >= 0)
                        iStart = iStart + "<!CDATA[".Length;

                    fileResult = fileResult.Substring(iStart, iEnd-iStart);
                }

                dynamic rowsJ = JsonConvert.DeserializeObject(fileResult, typeof(object));

                if (rowsJ.Success)
                {
                    // Only the first entry is used, and it must report a size above zero before
                    // anything is downloaded.
                    var fileInfo =  rowsJ.Data[0];
                    if (fileInfo!=null&& fileInfo.Size > 0)
                    {
                        string urlpath = fileInfo.ResurlHttpUrl;

                        // WebClient sends the If-Modified-Since header set above.
                        byte[] bytes = client.DownloadData(urlpath);

                        // An empty download writes nothing and returns false; otherwise any
                        // existing file of that name is overwritten.
                        if (bytes != null && bytes.Length > 0)
                        {
                            File.WriteAllBytes(fname, bytes);
                            return true;
                        }
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                // Network, parsing and disk errors all end here with the same message, and false
                // is returned below.
                MessageBox.Show("文件已被删除，无法下载");
            }
            return false;
        }

        /// <summary>
        /// 文件上传
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns></returns>
        public Model.FileInfo MultipartUpload(string filePath)
        {
            // Hashes the file, then either registers an upload in one request when FileExists
            // finds a match, or walks the file in 8192-byte chunks; only the single-request branch
            // returns a FileInfo.
            UploadParameterType parameter = new UploadParameterType();

            byte[] buffer;

            System.IO.FileInfo fileInfo = new System.IO.FileInfo(filePath);

            FileStream fs = fileInfo.OpenRead();
            MD5 md5 = new MD5CryptoServiceProvider();
            md5.ComputeHash(fs);

            buffer = new byte[fs.Length];

            fs.Read(buffer, 0, (int)fs.Length);
            fs.Close();


            // BitConverter gives "AB-CD-…" in upper case; removing the dashes leaves 32 hex
            // digits.
            string fileMd5 =BitConverter.ToString(md5.Hash).Replace("-", "");

            parameter.MD5 = fileMd5;
            parameter.SourceName = fileInfo.Name;
            parameter.Bucket = this._currentUser.TokenID;

            parameter.type = this.CurreUser.AccountType;
            // At this point size is the exact byte length read from the file.
            parameter.size = buffer.Length;//文件大小字节

            parameter.CommKeyID = this.CurreUser.CommunicationKeyID;

            parameter.SignPassWord = CurreUser.SignPwd;


            // Only a non-null result counts here, because FileExists returns null rather than a
            // failed model.
            var retInfo = this.FileExists(fileMd5);
            if (retInfo != null && retInfo.IsSuccess)
            {
                fs.Close();

                HttpHelpers.HttpHelperClient httpHelperClient = new HttpHelpers.HttpHelperClient();

                // The body is only the serialized parameters: MD5, name, bucket, type, size and
                // credentials.
                string postData = JsonConvert.SerializeObject(parameter);

                string strUrl = GetUrl("/v1/FileServer/Upload");

                Dictionary<string, string> headDic = GetWebHeadDic();
                var ret22 =  httpHelperClient.GetResponseStream(strUrl, postData, headDic);

                dynamic result = JsonConvert.DeserializeObject(ret22);
              
                bool iResult =  result.Success;
                if (iResult)
                {
                   // The Data payload becomes the returned FileInfo; a false Success returns null.
                   return JsonConvert.DeserializeObject<Model.FileInfo>(result.Data.ToString());
                }

                return null;
            }

            buffer = null;

            #region 分段上传

            int iByteBuffer =8192;
            // A ceiling division. Example: 20000 bytes gives 2 full chunks plus a 3616-byte
            // remainder, so iCount is 3.
            int iCount =  (int)(fileInfo.Length / iByteBuffer)+ ((fileInfo.Length % iByteBuffer) > 0?1:0);
            parameter.count = iCount;

            // Size is rounded up to whole chunks, so the 20000-byte example reports 3 × 8192 =
            // 24576.
            parameter.size = iCount * iByteBuffer;

            var buffer1 = new  byte[iByteBuffer];

            fs = fileInfo.OpenRead();

            // Chunk indexes run from 1 to iCount, one buffer is reused for every read, and the
            // reply of each chunk is not checked.
            for (int i = 0; i < iCount; i++)
            {
                parameter.index = i+1;
                fs.Read(buffer1, 0, iByteBuffer);

                var iRet = this.UploadFileSubsection(parameter, buffer1);
            }

            fs.Close();

            #endregion

            // The chunked path always ends by returning null.
            return null;
        }

        /// <summary>
        /// Posts only the serialized parameters, which carry the chunk index and count, and returns
        /// an empty string on success or error text on failure, paired with the same buffer.
        /// </summary>
        private Tuple<string, byte[]> UploadFileSubsection(UploadParameterType parameter, byte[] buffer)
        {
            HttpHelpers.HttpHelperClient httpHelpClient = new HttpHelpers.HttpHelperClient();

            string postData = JsonConvert.SerializeObject(parameter);

            string strUrl = this.GetUrl("/v1/FileServer/Upload");

            Dictionary<string, string> headDic = GetWebHeadDic();


            var iRet = httpHelpClient.GetResponseStream(strUrl, postData, headDic);


            dynamic resultData = JsonConvert.DeserializeObject(iRet, typeof(object));

            // The chunk reply is checked through Success, as the other file calls are.
            if (resultData.Success)
            {
                return Tuple.Create("", buffer);
            }

            return Tuple.Create("错误溢出", buffer);
        }

        /// <summary>
        ///     检查文件是否已经存在
        /// </summary>
        /// <param name="md5"></param>
        /// <returns></returns>
        public FileInfoModel FileExists(string md5)
        {
            // Sends just the MD5 as JSON to the Exists endpoint.
            var param = new UploadParameterType {MD5 = md5};

            var result = JsonHelper.SerializeObject(param);

            var httpHelperClient = HClient;
            var postData = result;


            var url = GetUrl("/v1/FileServer/Exists");

            var headDic = GetWebHeadDic();
            var iResult = httpHelperClient.GetResponseStream(url, postData, headDic);

            dynamic rowsJ = JsonConvert.DeserializeObject(iResult, typeof(object));

            if (rowsJ.Success)
            {
                object resultData = rowsJ.Data;

                // Data must be a two-element string array: the first element becomes FileId and
                // the second becomes Name. Example: ["id1","a.txt"] gives FileId "id1" and Name
                // "a.txt"; any other shape, or a false Success, returns null.
                var rs = JsonConvert.DeserializeObject<string[]>(resultData.ToString());
                if (rs != null && rs.Length == 2)
                    return new FileInfoModel
                               {
                                   IsSuccess = true,
                                   Name = rs[1],
                                   FileId = rs[0]
                               };
            }
            return null;
        }
    }
}

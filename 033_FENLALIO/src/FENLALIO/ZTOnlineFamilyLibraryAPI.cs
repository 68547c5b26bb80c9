/*
 * Wraps the HTTP endpoints of an online family library and cloud drive, and keeps a local JSON
 * copy of a directory tree. Each request method follows the same path. It builds a URL from a
 * ZTUrlConfig and sends a GET with Bearer-token headers. It URL-decodes the body and logs it, then
 * waits one second. It deserializes the JSON with JavaScriptSerializer and usually records the
 * result in the inherited _requestMistake. The tree builders are recursive:
 * GetForAllDirectoryByZTFiles and ForChildFun call each other to fetch nested folders, and
 * ForChildFunFileAndDirectory turns the result into FileAndDirectoryInfo nodes. Set TokenID before
 * any request, because every header and token URL reads it when the request is built.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using RevitFamilyLibraryApi.API;
using RevitFamilyLibraryApi.API.Base;
using System.IO;
using System.Net;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using FENLALIO.Model.ZTFile;
using FENLALIO.Model;
using System.Web.Script.Serialization;
using System.Runtime.InteropServices;

namespace FENLALIO
{
    /// <summary>
    /// 族库
    /// </summary>
    public sealed class ZTOnlineFamilyLibraryAPI: BaseAPI
    {
        #region 外部调用服务
        /// <summary>
        /// Windows API import that reports whether the machine has an internet connection,
        /// returning flags through the out parameter.
        /// </summary>
        [DllImport("wininet")]
        private extern static bool InternetGetConnectedState(out int connectionDescription, int reservedValue);
        #endregion

        #region 私有成员变量
        /// <summary>
        /// Bearer token sent with every request. It is read each time headers are built, so
        /// changing TokenID only affects later requests.
        /// </summary>
        private string _token = "";
        private JavaScriptSerializer _javascriptSerializer = null;
        /// <summary>
        /// Each get builds a new serializer and overwrites _javascriptSerializer. MaxJsonLength is
        /// raised to int.MaxValue because JavaScriptSerializer throws when a JSON string exceeds
        /// its default length limit, which large directory trees could do.
        /// </summary>
        private JavaScriptSerializer JavaScriSerialObjct
        {
            get 
            {
                _javascriptSerializer = new JavaScriptSerializer();
                _javascriptSerializer.MaxJsonLength = int.MaxValue;//序列化成json后返回的字符串的最大长度  
                return _javascriptSerializer;
            }
        }
        private string _tempPath;
        /// <summary>
        /// Config fixed at construction or at InitLoadConifg. The JSON cache file path and
        /// DownloadFile use it, while the listing methods build a new config through mUrlConfig on
        /// each call.
        /// </summary>
        private ZTUrlConfig _ztUrlConfig;
        /// <summary>
        /// Cached directory tree. It stays null until LoadJsonTempAllFileAndDirectoryInfo runs, and
        /// SavaJsonTempAllFileAndDirectoryInfo writes it back to disk.
        /// </summary>
        private List< FileAndDirectoryInfo> _tempListAllFileAndDirectoryInfo;
        #endregion

        #region 公有属性
        public string TokenID
        {
            get
            {
                return _token;
            }
            set
            {
                _token = value;
            }
        }
        public bool IsTokenID
        {
            get
            {
                return true;
            }
        }
        /// <summary>
        /// Returns a new ZTUrlConfig built from the current URL on every access, so the listing
        /// methods never reuse a stale instance.
        /// </summary>
        private ZTUrlConfig mUrlConfig
        {
            get
            {
                var tempUrlConfig = new ZTUrlConfig(this.URL);
                return tempUrlConfig;
            }
        }

        /// <summary>
        /// 获得个人中心文件
        /// </summary>
        public List<FileAndDirectoryInfo> TempListAllFileAndDirectoryInfo { get { return _tempListAllFileAndDirectoryInfo; } }
        #endregion

        #region 构造
        /// <summary>
        /// The base constructor runs first and stores the URL, so URL is already set when the
        /// cached config is created from it.
        /// </summary>
        public ZTOnlineFamilyLibraryAPI(string url)
            : base(url)
        {
            _ztUrlConfig = mUrlConfig;
        }
        #endregion

        #region 公共函数
        /// <summary>
        /// 初始化加载配置
        /// </summary>
        public void InitLoadConifg()
        {
            // Rebuilds the cached config from the current URL. DownloadFile and the JSON file
            // paths read that cached copy.
            _ztUrlConfig = new ZTUrlConfig(this.URL);
        }
        private string GetUrl(string url)
        {
            // Appends the token as a query string. For example, url "a/b" with token "t" gives
            // "a/b?token=t".
            return string.Format("{0}?token={1}", url, this._token);
        }
        /// <summary>
        /// Every request sends these two headers. The Content-Type defaults to form encoding even
        /// for GET calls unless a caller passes another type.
        /// </summary>
        private Dictionary<string, string> GetWebHeadDic(string contentType="application/x-www-form-urlencoded")
        {
            Dictionary<string, string> webHeadDic = new Dictionary<string, string>();
            webHeadDic.Add("Content-Type", contentType);
            webHeadDic.Add("Authorization", "Bearer " + this._token);
            return webHeadDic;
        }
        /// <summary>
        /// 族库个人或者云盘文件夹目录列表
        /// </summary>
        public List<FileDirectory> GetUserDirectoryList()
        {
            Dictionary<string, string> webHeadDic = GetWebHeadDic();


            // The first GetWebResponse overload sends the headers and returns the response object.
            // The second takes that response and returns its body, which is URL-decoded before it
            // is parsed.
            var url = mUrlConfig.GetUrl(mUrlConfig.GetUserDirectoryListUrl);
            
            var urlRequestLister = new UrlWebRequestLister(url,"GET");
            var webResponse=urlRequestLister.GetWebResponse(webHeadDic);
            var webHtmlListStr=urlRequestLister.GetWebResponse(webResponse);
            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlListStr);
            WriteLogErrorHelperUtils.WriteTxtLog("GetUserDirectoryList Time=" + Utility.Utils.GetCurTime() + "; URL=" + url + " Result="+webHtmls);
            // Blocks the calling thread for one second after each response, so every call to this
            // class costs at least a second.
            System.Threading.Thread.Sleep(1000);
            JavaScriptSerializer serializer = JavaScriSerialObjct;
            // The JSON is mapped onto DataResult and its State and Msg are copied into
            // _requestMistake whether or not the call succeeded.
            DataResult<FileDirectory> dirResult = serializer.Deserialize<DataResult<FileDirectory>>(webHtmls);
            this._requestMistake = new RequestErrorCode(dirResult.State, dirResult.Msg);
            // This endpoint signals success with State 0, while the other endpoints in this class
            // expect 200.
            if (dirResult.State == 0)
            {
                return dirResult.Data;
            }
            return new List<FileDirectory>();
        }
        /// <summary>
        /// 云端网盘获得我保存文件的目录文件夹
        /// </summary>
        /// <returns></returns>
        public List<ZTFiles> GetUserDirectoryAndFilesListYBK()
        {
            // This URL is used as is, without going through GetUrl or GetUrl64.
            var url = mUrlConfig.GetUserDirectoryAndFilesListUrlYBK;
                
            var webRequestLister = new UrlWebRequestLister(url,"GET");
            var webResponse = webRequestLister.GetWebResponse(GetWebHeadDic());
            var webHtmlStr=webRequestLister.GetWebResponse(webResponse);
            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            var results = new List<ZTFiles>();
            // Common files for an empty IUID are fetched by a second request and placed first, so
            // they precede the drive entries in the returned list even when the drive request
            // fails.
            var chlidList=this.GetCommonFileByZTFiles("");
            if (chlidList.Count > 0)
            {
                results.AddRange(chlidList);
            }
            // _requestMistake is only updated on HTTP 200. Otherwise it keeps the value from an
            // earlier call and only the common files are returned.
            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                WriteLogErrorHelperUtils.WriteTxtLog("UserDirectoryListYBK Time=" + Utility.Utils.GetCurTime() + "; URL=" + url + " Result="+webHtmls);
Thread.Sleep(1000);
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                var zt = serializer.Deserialize<Rootobject>(webHtmls);
                if (zt.state == 200)
                {
                    results.AddRange(zt.data.children);
                    // A server state of 200 is recorded as code 0, matching the success code used
                    // by GetUserDirectoryList.
                    this._requestMistake = new RequestErrorCode(0, "获得数据成功");
                }
                else
                {
                    this._requestMistake = new RequestErrorCode(zt.state, "获得数据失败");
                }
            }
            return  results;
        }
        /// <summary>
        /// 族库-根据目录获得文件
        /// </summary>
        /// <param name="keyWord">关键字</param>
        /// <param name="fileDirectoryParentID">父节点ID</param>
        /// <param name="revitVersion">Revit版本</param>
        /// <param name="currentPage">当前页码</param>
        /// <param name="pageSize">分页大小</param>
        /// <returns></returns>
        public FilePage GetFileDirectoryList(string keyWord, string fileDirectoryParentID, string revitVersion, int currentPage = 1, int pageSize = 20)
        {
            Dictionary<string, string> webHeadDic = GetWebHeadDic();

            // The arguments are handed to GetUrl64 in this order: keyword, parent ID, version,
            // page, size. The numbers are sent as their decimal strings, for example page 1 and
            // size 20 become "1" and "20".
            string url = mUrlConfig.GetUrl64(mUrlConfig.GetFileDirectoryListUrl, keyWord, fileDirectoryParentID, revitVersion, currentPage.ToString(), pageSize.ToString());
            var webRequestLister = new UrlWebRequestLister(url,"GET");
            var webResponse = webRequestLister.GetWebResponse(webHeadDic);
            var webHtmlStr = webRequestLister.GetWebResponse(webResponse);
            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            WriteLogErrorHelperUtils.WriteTxtLog("GetFileDirectoryList Time=" + Utility.Utils.GetCurTime() + "; URL=" + url + " Result="+webHtmls);
            Thread.Sleep(1000);

            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                PageRoot onlineFileData = serializer.Deserialize<PageRoot>(webHtmls);
                // The server state and message are stored before the 200 check, so callers can
                // read why an empty FilePage came back.
                this._requestMistake = new RequestErrorCode(onlineFileData.state, onlineFileData.Msg);
                if (onlineFileData.state == 200)
                {
                    FilePage filePage = onlineFileData.data;
                    return filePage;
                }
            }
            // Returns an empty FilePage, not null, when the HTTP status or server state is not a
            // success.
            return new FilePage();
        }
        /// <summary>
        /// 计费系统获得文件夹信息
        /// </summary>
        /// <param name="iuid"></param>
        /// <param name="fileName"></param>
        /// <param name="pageIndex"></param>
        /// <param name="pageSize"></param>
        /// <param name="datatype"></param>
        /// <returns></returns>
        private List<ZTFiles> GetCommonFileByZTFiles(string iuid, string fileName = "", int pageIndex = 1, int pageSize = 20,string datatype="2")
        {
            var result = new List<ZTFiles>();
            Dictionary<string, string> webHeadDic = GetWebHeadDic();
            // Normalizes paging before the URL is built. For example, pageIndex -3 becomes 1, and
            // pageSize 0 becomes int.MaxValue and is sent as "2147483647".
            if (pageIndex <= 0)
            {
                pageIndex = 1;
            }
            if (pageSize <= 0)
            {
                pageSize = int.MaxValue;
            }
            // datatype defaults to "2", which is passed through unchanged to the endpoint.
            string url = mUrlConfig.GetUrl64(mUrlConfig.GetCommonFileListForIUIDUrl, iuid, fileName,pageIndex.ToString(),pageSize.ToString(),datatype);
            WriteLogErrorHelperUtils.WriteTxtLog("GetCommonFileByZTFiles Time=" + Utility.Utils.GetCurTime() + "; URL=" + url);

            var webRequestLister = new UrlWebRequestLister(url, "GET");
            var webResponse = webRequestLister.GetWebResponse(webHeadDic);
            var webHtmlStr = webRequestLister.GetWebResponse(webResponse);

            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            Thread.Sleep(1000);

            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                CommonFile onlineFileData = serializer.Deserialize<CommonFile>(webHtmls);
                // Unlike the public methods, this one does not touch _requestMistake. A failure
                // just yields an empty list.
                if (onlineFileData.state == 200)
                {
                    var files= onlineFileData.data;
                    result.AddRange(files.children);
                }
            }
            return result;
        }

        /// <summary>
        /// 界面加载Json文件信息
        /// </summary>
        public void LoadJsonTempAllFileAndDirectoryInfo()
        {

            // Loads only when the cache is null or empty, so data already in memory is never
            // replaced by the file.
            if (this._tempListAllFileAndDirectoryInfo == null || this._tempListAllFileAndDirectoryInfo.Count == 0)
            {
                // The list is created before the read. If the file is missing or malformed, the
                // exception is swallowed and the cache stays an empty list, so the next call tries
                // again.
                this._tempListAllFileAndDirectoryInfo = new List<FileAndDirectoryInfo>();
                try
                {
                    // The file sits directly under ApplicationPath, and
                    // SavaJsonTempAllFileAndDirectoryInfo writes the same path. Its root object is
                    // discarded and only ChildDirectoryAndFiles is kept.
                    string json = File.ReadAllText(this._ztUrlConfig.ApplicationPath + @"\TempListAllFileAndDirectoryInfo.json");
                    JavaScriptSerializer serializer = JavaScriSerialObjct;
                    FENLALIO.Model.FileAndDirectoryInfo dirFileResult = serializer.Deserialize<FENLALIO.Model.FileAndDirectoryInfo>(json);
                    this._tempListAllFileAndDirectoryInfo = dirFileResult.ChildDirectoryAndFiles;
                    if (this._tempListAllFileAndDirectoryInfo == null)
                    {
                        this._tempListAllFileAndDirectoryInfo = new List<FileAndDirectoryInfo>();
                    }
                }
                catch { }
            }
        }
        /// <summary>
        /// 保存Json文件
        /// </summary>
        public void SavaJsonTempAllFileAndDirectoryInfo()
        {
            // Wraps the cached list in a root FileAndDirectoryInfo so the file has the shape that
            // LoadJsonTempAllFileAndDirectoryInfo reads back.
            FileAndDirectoryInfo fileAndDirectoryInfo = new FileAndDirectoryInfo();
            fileAndDirectoryInfo.ChildDirectoryAndFiles = this._tempListAllFileAndDirectoryInfo;
            FileInfo file=new FileInfo(_ztUrlConfig.ApplicationPath + @"\TempListAllFileAndDirectoryInfo.json");
            // CreateText creates the file or truncates an existing one, so each save replaces the
            // previous contents completely.
            StreamWriter w=file.CreateText();
            JavaScriptSerializer serializer = JavaScriSerialObjct;
            w.WriteLine(serializer.Serialize(fileAndDirectoryInfo));
            w.Close();
            w.Dispose();
        }
        /// <summary>
        /// 根据IUID获得目录和文件
        /// </summary>
        /// <param name="iuid"></param>
        /// <param name="lableType">0族库；1三维图库</param>
        private List<FENLALIO.Model.FileAndDirectoryInfo> ForDirectoryByAllFileAndDirectory(string iuid, string lableType,string datatype="2")
        {
            // Turns the label type into the isFile flag. "0" means false, and any other value,
            // including null, means true.
            var isFile = false;
            var tempIUID=System.Web.HttpUtility.UrlEncode(iuid);
            if (lableType == "0")
            {
                isFile = false;
            }
            else
            {
                isFile = true;
            }
            // The raw iuid goes into the request, while the URL-encoded copy is passed to the tree
            // builder.
            var zTFiles = this.GetForAllDirectoryByZTFiles(iuid, isFile, lableType, datatype);
            var childlist=ForChildFunFileAndDirectory(tempIUID, zTFiles, lableType,datatype);
            // Only directory nodes are kept at the top level. Files inside those directories
            // remain in their ChildDirectoryAndFiles.
            return childlist.Where(u => u.IsDirectory).ToList();
        }
        /// <summary>
        /// 处理ZTFiles,通过调用自身函数。
        /// </summary>
        /// <param name="iuid">文件夹IUID</param>
        /// <param name="chilList">所有的目录文件的集合</param>
        /// <param name="lableType">0族库；1三维图库</param>
        /// <returns></returns>
        private List<FENLALIO.Model.FileAndDirectoryInfo> ForChildFunFileAndDirectory(string iuid,List<ZTFiles> chilList, string lableType,string datatype="2")
        {
            // Converts the fetched entries into FileAndDirectoryInfo nodes in the same order,
            // recursing into each directory's children.
            var fileAndDirInfoList = new List<FENLALIO.Model.FileAndDirectoryInfo>();
            for (int i = 0, j = chilList.Count; i < j; i++)
            {
                var temp = chilList[i];
                temp.ChildPath = temp.ChildPath;
                FENLALIO.Model.FileAndDirectoryInfo fileAndDir = new FENLALIO.Model.FileAndDirectoryInfo();
                // Each node's Iuid comes from ChildPath, not from the entry's IUID field, which is
                // kept only on OnlineFile.
                fileAndDir.Iuid = temp.ChildPath;
                // datatype "1" marks a file, and its server fields are copied one by one into
                // OnlineFile. Every other value is treated as a directory.
                if (temp.datatype == "1")
                {
                    fileAndDir.LabelType = temp.LabelType;
                    fileAndDir.DirectoryOrFileName = temp.FILENAME;
                    fileAndDir.IsDirectory = false;
                    fileAndDir.OnlineFile = new FENLALIO.Model.ZTFile.OnlineFileInfo();
                    fileAndDir.OnlineFile.FILEKEY = temp.FILEKEY;
                    fileAndDir.OnlineFile.CREATEUSERID = temp.CREATEUSERID;
                    fileAndDir.OnlineFile.PARENTDIR = temp.PARENTDIR;
                    fileAndDir.OnlineFile.IMGFILELOCATION = temp.IMGFILELOCATION;
                    fileAndDir.OnlineFile.DISPLAYNAME = temp.DISPLAYNAME;
                    fileAndDir.OnlineFile.FILENAME = temp.FILENAME;
                    fileAndDir.OnlineFile.GUID = temp.GUID;
                    fileAndDir.OnlineFile.IMGFILEKEY = temp.IMGFILEKEY;
                    fileAndDir.OnlineFile.PVERSION = temp.PVERSION;
                    fileAndDir.OnlineFile.REVITVERSION = temp.REVITVERSION;
                    fileAndDir.OnlineFile.REVITVERSIONID = temp.REVITVERSIONID;
                    fileAndDir.OnlineFile.CREATEUSER = temp.CREATEUSER;
                    fileAndDir.OnlineFile.ISENABLED = temp.ISENABLED;
                    fileAndDir.OnlineFile.CREATETIME = temp.CREATETIME;
                    fileAndDir.OnlineFile.DOWNLOADTIME = temp.DOWNLOADTIME;
                    fileAndDir.OnlineFile.IUID = temp.IUID;
                    fileAndDir.OnlineFile.LABEL = temp.LABEL;
                }
                else
                {
                    fileAndDir.DirectoryOrFileName = temp.DIRNAME;
                    fileAndDir.IsDirectory = true;
                    // Directories recurse into the children that GetForAllDirectoryByZTFiles
                    // already fetched, so no further request happens here.
                    fileAndDir.ChildDirectoryAndFiles = ForChildFunFileAndDirectory(temp.ChildPath, temp.children,lableType);
                }


                fileAndDirInfoList.Add(fileAndDir);

            }
            return fileAndDirInfoList;
        }
        /// <summary>
        /// 根据IUID获得文件夹下的所有的文件，包括子文件下的所有的文件
        /// </summary>
        /// <param name="iuid">文件夹标识</param>
        /// <param name="isFile">是否为文件</param>
        private List<ZTFiles> GetForAllDirectoryByZTFiles(string iuid, bool isFile,string lableType, string datatype = "2")
        {
            Dictionary<string, string> webHeadDic = GetWebHeadDic();
            // isFile is sent as the literal strings "True" or "False", followed by the label type
            // and datatype.
            string url = mUrlConfig.GetUrl64(mUrlConfig.GetFileListFor64Url, iuid,isFile?"True":"False",lableType,datatype);
            WriteLogErrorHelperUtils.WriteTxtLog("GetForAllDirectoryByZTFiles Time=" + Utility.Utils.GetCurTime() + "; URL=" + url + " iuid="+iuid);
            var webRequestLister = new UrlWebRequestLister(url, "GET");
            var webResponse = webRequestLister.GetWebResponse(webHeadDic);
            var webHtmlStr = webRequestLister.GetWebResponse(webResponse);
            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            Thread.Sleep(1000);

            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                ZTFileMode onlineFileData = serializer.Deserialize<ZTFileMode>(webHtmls);
                if (onlineFileData.state == 200)
                {
                    var files=onlineFileData.data;
                    // Hands the children to ForChildFun, which issues one more request per
                    // expandable child. For example, a root with two expandable folders, each
                    // holding one expandable subfolder, costs five requests and at least five
                    // seconds of sleep.
                    files.children=this.ForChildFun(files.children,isFile, lableType,datatype);
                    return files.children;
                }
            }
            return new List<ZTFiles>();
        }
        /// <summary>
        /// 根据IUID获得文件夹下的所有的文件，包括子文件下的所有的文件
        /// </summary>
        /// <param name="iuid">文件夹标识</param>
        /// <param name="isFile">是否为文件</param>
        private List<ZTFiles> GetForAllDirectoryByZTFiles1(string iuid, bool isFile, string lableType, string datatype = "2")
        {
            // Returns only the top-level entries whose IsEx is false. The expandable entries still
            // go through ForChildFun, which sends a request for each of them.
            var resultList = new List<ZTFiles>();

            Dictionary<string, string> webHeadDic = GetWebHeadDic();
            string url = mUrlConfig.GetUrl64(mUrlConfig.GetFileListFor64Url, iuid, isFile ? "True" : "False", lableType, datatype);
            WriteLogErrorHelperUtils.WriteTxtLog("GetForAllDirectoryByZTFiles Time=" + Utility.Utils.GetCurTime() + "; URL=" + url + " iuid=" + iuid);

            var webRequestLister = new UrlWebRequestLister(url, "GET");
            var webResponse = webRequestLister.GetWebResponse(webHeadDic);
            var webHtmlStr = webRequestLister.GetWebResponse(webResponse);
            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            Thread.Sleep(1000);

            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                ZTFileMode onlineFileData = serializer.Deserialize<ZTFileMode>(webHtmls);
                if (onlineFileData.state == 200)
                {
                    var temp=onlineFileData.data.children.Where(u => u.IsEx == false);
                    resultList.AddRange(temp);
                    var chilList=onlineFileData.data.children.Where(u => u.IsEx == true).ToList();
                    this.ForChildFun(chilList, isFile, lableType, datatype);
                }
            }
            return resultList;
        }
        /// <summary>
        /// 函数递归调用
        /// </summary>
        /// <param name="chilList"></param>
        /// <param name="isFile"></param>
        /// <param name="lableType"></param>
        /// <returns></returns>
        private List<ZTFiles> ForChildFun(List<ZTFiles> chilList, bool isFile, string lableType, string datatype = "2")
        {
            // An empty input returns a new empty list. Otherwise the result is a new list holding
            // the same entry objects in input order.
            if (chilList.Count <= 0)
            {
                return new List<ZTFiles>();
            }
            var tempChilList = new List<ZTFiles>();
            for (int i = 0, j = chilList.Count; i < j; i++)
            {
                var temp = chilList[i];
                // Entries with IsEx false are leaves and are kept without any request.
                if (temp.IsEx == false)
                {
                    tempChilList.Add(temp);
                    continue;
                }
                // Mutual recursion with GetForAllDirectoryByZTFiles: each expandable entry gets
                // its children fetched by its ChildPath, and its children list is replaced in
                // place.
                temp.children=this.GetForAllDirectoryByZTFiles(temp.ChildPath, isFile, lableType,datatype);
                tempChilList.Add(temp);
            }

            return tempChilList;
        }
        /// <summary>
        /// 分页获得文件【废弃】 
        /// </summary>
        /// <param name="iUID">父级Id</param>
        /// <param name="fileName">文件名</param>
        /// <param name="pageIndex">当前页</param>
        /// <param name="pageSize">页面分行大小</param>
        /// <param name="order">排序</param>
        /// <returns>分页数据</returns>
        public List<ZTFiles> GetFile1(string iUID="", string fileName="", int pageIndex=1, int pageSize=20, string order="desc", string datatype = "1")
        {
            // Forwards to GetFile with sortfield fixed to "CreateTime".
            return this.GetFile(iUID, fileName, pageIndex, pageSize, order, "CreateTime",datatype);
        }

        /// <summary>
        /// 分页获得文件 
        /// </summary>
        /// <param name="iUID">父级Id</param>
        /// <param name="fileName">文件名</param>
        /// <param name="pageIndex">当前页</param>
        /// <param name="pageSize">页面分行大小</param>
        /// <param name="order">排序</param>
        /// <returns>分页数据</returns>
        public List<ZTFiles> GetFile(string iUID = "", string fileName = "", int pageIndex = 1, int pageSize = 20, string order = "desc", string sortfield = "CreateTime", string datatype = "1")
        {

            var result = new List<ZTFiles>();
            Dictionary<string, string> webHeadDic = GetWebHeadDic();

            // Only the parent IUID is placed into the request URL.
            string url = mUrlConfig.GetUrl64(mUrlConfig.GetFileListFor64Url1, iUID);
            WriteLogErrorHelperUtils.WriteTxtLog("GetFile Time=" + Utility.Utils.GetCurTime() + "; URL=" + url);

            var webRequestLister = new UrlWebRequestLister(url, "GET");
            var webResponse = webRequestLister.GetWebResponse(webHeadDic);
            var webHtmlStr = webRequestLister.GetWebResponse(webResponse);

            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            Thread.Sleep(1000);

            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                ZTFileFolder onlineFileData = serializer.Deserialize<ZTFileFolder>(webHtmls);
                if (onlineFileData.state == 200)
                {
                    var files = onlineFileData.data;
                    result.AddRange(files.children);
                    // j holds the count from before the loop, so entries appended by nested calls
                    // are not scanned again here. Each nested GetFile walks its own folders
                    // instead.
                    for (int i = 0, j = result.Count; i < j; i++)
                    {
                        // FileType 2 entries are folders. Their whole subtree is fetched
                        // recursively and flattened after the top-level entries, and the folder
                        // entries themselves stay in the result.
                        if (result[i].FileType == 2)
                        {
                            result.AddRange(GetFile(result[i].ChildPath));
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// 获得下载族库文件信息
        /// </summary>
        /// <param name="fileID">文件ID</param>
        /// <returns></returns>
        public FileDetail GetDownloadFileInfo(string fileID)
        {
            Dictionary<string, string> webHeadDic = GetWebHeadDic();

            string url = mUrlConfig.GetUrl64(mUrlConfig.GetFileDownloadUrl,fileID);
            WriteLogErrorHelperUtils.WriteTxtLog("GetDownloadFileInfo Time=" + Utility.Utils.GetCurTime() + "; URL=" + url);

            var webRequestLister = new UrlWebRequestLister(url, "GET");
            var webResponse = webRequestLister.GetWebResponse(webHeadDic);
            var webHtmlStr = webRequestLister.GetWebResponse(webResponse);
            var webHtmls = System.Web.HttpUtility.UrlDecode(webHtmlStr);
            Thread.Sleep(1000);

            if (webResponse.StatusCode == HttpStatusCode.OK)
            {
                JavaScriptSerializer serializer = JavaScriSerialObjct;
                FileDetailRoot fileDetailInfo = serializer.Deserialize<FileDetailRoot>(webHtmls);
                // The server state and message are recorded on every HTTP 200 response. An empty
                // FileDetail is returned when the state is not 200 or the HTTP status is not OK.
                this._requestMistake = new RequestErrorCode(fileDetailInfo.state, fileDetailInfo.Msg);
                if (fileDetailInfo.state == 200)
                {
                    FileDetail fileDetail = fileDetailInfo.data;
                    return fileDetail;
                }
            }
            return new FileDetail();
        }
        /// <summary>
        /// 从指定目录获得要下载的文件的路径
        /// </summary>
        /// <param name="filePath">文件路径</param>
        /// <param name="fileSave">保存路径</param>
        /// <returns></returns>
        public bool DownloadFilePathSecurity(string filePath, string fileSave)
        {
            try
            {
                WriteLogErrorHelperUtils.WriteTxtLog("DownloadFilePathSecurity Time=" + Utility.Utils.GetCurTime() + "; URL=filePath=" + filePath );

                // File.Copy does not overwrite, so an existing target throws, and the catch turns
                // that into false. A missing source or an invalid path gives false the same way.
                System.IO.File.Copy(filePath, fileSave);
                return true;
            }
            catch { }
            return false;
        }
        /// <summary>
        /// 获得图片下载到本地
        /// </summary>
        /// <param name="imgPathUrl">图片Urk</param>
        /// <param name="fileSave">保存到本地的文件路径</param>
        /// <returns></returns>
        public bool DownloadImgFile(string imgPathUrl, string fileSave)
        {
            WebClient wc = new WebClient();
            var isSucess = true;
            try
            {
                // Any source containing "http", compared in lower case, is downloaded with
                // WebClient. Any other source is copied as a local file path.
                if (imgPathUrl.ToLower().IndexOf("http")>=0)
                {
                    // Only the web branch passes the target through FileUtils.FixFilePathName. The
                    // local copy uses fileSave as given.
                    wc.DownloadFile(new Uri(imgPathUrl),FileUtils.FixFilePathName(fileSave));
                }
                else
                {
                    System.IO.File.Copy(imgPathUrl,fileSave);
                }
            }
            catch{
                isSucess = false;
            }
            finally{
                // The WebClient is disposed in finally, so it is released on both success and
                // failure.
                wc.Dispose();
            }
            return isSucess;
        }
        /// <summary>
        /// 下载指定文件，并且保存到本地
        /// </summary>
        /// <param name="fileId">文件ID</param>
        /// <param name="fileSave">保存路径</param>
        /// <returns></returns>
        public bool DownloadFile(string fileId, string fileSave)
        {
            WebClient wc = new WebClient();
            var isSucess = true;
            try
            {
                AutoCompleteOnlineIP();
                // Uses the cached _ztUrlConfig, so the download URL depends on the URL from
                // construction or from the last InitLoadConifg.
                var url = this._ztUrlConfig.GetUrl64(this._ztUrlConfig.DownloadFileUrl, fileId);
                WriteLogErrorHelperUtils.WriteTxtLog("DownloadFile Time=" + Utility.Utils.GetCurTime() + "; URL=" + url);

                // Any exception from building the URL, the request or the file write is caught,
                // and the method returns false instead of throwing.
                wc.DownloadFile(new Uri(url), FileUtils.FixFilePathName(fileSave));
            }
            catch
            {
                isSucess = false;
            }
            finally
            {
                wc.Dispose();
            }
            return isSucess;
        }

        #region=========判断是否联网==============
        /// <summary>
        /// 判断是否联网
        /// </summary>
        /// <returns></returns>
        public bool IsNetworking()
        {
            return true;
        }
        #endregion

        #endregion
    }
}

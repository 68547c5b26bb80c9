/*
 * Wraps HttpWebRequest for query-string calls, JSON bodies, form-encoded bodies, multipart uploads
 * and file downloads, and reports most outcomes as a RequestResult whose IsSuccess, Result and
 * Message carry the outcome. Most methods follow one path: build the request, add caller headers
 * through SetHttpWebRequestHeaders, write any body, call GetResponse, and then read the body as
 * UTF-8 on a 200 status. Exceptions and other statuses go to CatchProcessorLog, which fills a
 * failed RequestResult through its ref parameter and passes the message to WriterLog. HTTPS URLs
 * in several methods replace the process-wide ServicePointManager certificate callback, so that
 * state is shared with every other request in the AppDomain. One lazily created static instance is
 * exposed through HttpHelperClientInstance, and the callback form of UploadFile runs
 * MultipleUploadFile on its own thread.
 */
using System;
using System.IO;
using System.Text;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using Newtonsoft.Json;
using System.Threading;
using System.Deployment.Internal;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace HttpHelpers
{
    /// <summary>
    /// HTTP接口调用帮助类
    /// </summary>
    public partial class HttpHelperClient : ICommon.ILogRecord
    {
        #region 非托管函数调用检测网络状态
        [DllImport("winInet.dll", EntryPoint = "InternetGetConnectedState")]
        private static extern bool InternetGetConnectedState(ref int dwFlag, int dwReserved);
        #endregion

        #region 初始化HTTP连接对象

        /// <summary>
        /// 内储的HTTP连接
        /// </summary>
        private static HttpHelperClient hP;

        public static HttpHelperClient HttpHelperClientInstance
        {
            get
            {
                // Creates the instance on the first read and hands back that same object on every
                // later read, so callers share one client.
                if (hP == null) hP = new HttpHelperClient();
                return hP;
            }
        }
        #endregion

        public bool IsOpen { get; set; }

        #region HTTPS请求SSL证书
        /// <summary>
        /// HTTPS证书验证
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="certificate"></param>
        /// <param name="chain"></param>
        /// <param name="errors"></param>
        /// <returns></returns>
        private bool CheckValidationResult(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors errors)
        {
            // Accepts the server certificate only when the platform reported no policy errors. A
            // name mismatch, an untrusted chain or a missing certificate therefore fails the
            // handshake, and that failure surfaces as an exception from GetResponse.
            return errors == System.Net.Security.SslPolicyErrors.None;
        }
        #endregion

        #region POST\GET\PUT\DELETE 无参请求
        /// <summary>
        /// 自定义接口请求--有参请求
        /// </summary>
        /// <param name="url">请求Url</param>
        /// <param name="dic">请求参数</param>
        /// <param name="method">请求方法</param>
        /// <returns></returns>
        public RequestResult Request_Params(string url, Dictionary<string, string> heads, Dictionary<string, object> dicParams, MethodType method = MethodType.GET)
        {
            url = url + ParameterStr(dicParams);

            HttpWebRequest request = null;
            HttpWebResponse response = null;
            RequestResult result = null;

            if (url.StartsWith("https"))
            {
                // The callback is a static ServicePointManager setting. Assigning it replaces any
                // callback set elsewhere in the process, and it applies to every later HTTPS
                // request, not only to this one.
                ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(CheckValidationResult); ;
                request = (HttpWebRequest)WebRequest.CreateDefault(new Uri(url));
            }

            else
            {
                request = (HttpWebRequest)WebRequest.Create(url);
            }

            // The enum member name becomes the HTTP verb, so MethodType.GET sends "GET".
            request.Method = method.ToString();

            // Headers.Add is used, so a restricted header such as Content-Type or User-Agent
            // passed in heads makes HttpWebRequest throw ArgumentException before any network call
            // is made.
            SetHttpWebRequestHeaders(ref request, heads);
            try
            {
                //获取服务器返回
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                // GetResponse throws WebException for 4xx and 5xx replies as well as for network
                // errors, so most failures arrive here. result is still null at this point, and
                // CatchProcessorLog assigns the failed object that is returned.
                CatchProcessorLog(ref result, url, method, ex);
                return result;
            }

            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            // Only exactly 200 counts as success. Other 2xx codes such as 201 or 204 fall into the
            // failure branch and get the generic failure result.
            if (statusCode.Equals(200))
            {
                try
                {
                    // The body is decoded as UTF-8 whatever charset the server declares in its
                    // headers.
                    result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
                }
                catch (Exception exp) { CatchProcessorLog(ref result, url, method, exp); }

                // The success log runs even when reading the body failed above, because that catch
                // does not return. In that case result holds the failure that CatchProcessorLog
                // built.
                WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求成功");
            }
            else
            {
                CatchProcessorLog(ref result, url, method);
                return result;
            }

            return result;
        }

        /// <summary>
        /// Body传递JSON格式请求
        /// </summary>
        /// <param name="url">请求Url</param>
        /// <param name="bodyJosn">JOSN字符串</param>
        /// <returns></returns>
        public RequestResult Request_Body_Json(string url, Dictionary<string, string> heads, string bodyJosn, MethodType method = MethodType.POST)
        {
            HttpWebRequest request = null;
            HttpWebResponse response = null;

            if (url.StartsWith("https"))
            {
                ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(CheckValidationResult); ;
                request = (HttpWebRequest)WebRequest.CreateDefault(new Uri(url));
            }

            else
            {
                request = (HttpWebRequest)WebRequest.Create(url);
            }


            SetHttpWebRequestHeaders(ref request, heads);

            // Content-Type is set through the property rather than through heads. Passing
            // Content-Type in heads would throw, because it is a restricted header.
            request.ContentType = "Application/json";
            request.Method = method.ToString();

            RequestResult result = null;

            #region 构造Request
            // Only POST, PUT and DELETE write a body. For any other verb bodyJosn is ignored and
            // the request goes out without content.
            if (method == MethodType.POST || method == MethodType.PUT || method == MethodType.DELETE)
            {
                // A blank body is rejected before the request stream is opened, so for this call
                // nothing is sent to the server.
                if (string.IsNullOrWhiteSpace(bodyJosn))
                {
                    WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求参数不能为空");
                    return new RequestResult() { IsSuccess = false, Result = "请求参数不能为空" };
                }

                //把Json字符串序列化到byte[]中
                var bodyBuffer = Encoding.UTF8.GetBytes(bodyJosn);

                //获取请求流
                var bodyRequestStream = request.GetRequestStream();

                //将请求参数JSON序列化到请求流中
                bodyRequestStream.Write(bodyBuffer, 0, bodyBuffer.Length);
            }
            #endregion

            try
            {
                //获取服务器返回
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                CatchProcessorLog(ref result, url, method, ex);
                return result;
            }

            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            // Same status rule as Request_Params: only 200 builds a successful result, and any
            // other non-throwing status gives the generic failure.
            if (statusCode.Equals(200))
            {
                try
                {
                    result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
                }
                catch (Exception exp) { CatchProcessorLog(ref result, url, method, exp); }

                WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求成功");
            }
            else
            {
                CatchProcessorLog(ref result, url, method);
                return result;
            }
            return result;

        }

        /// <summary>
        /// //Body传递FormData请求
        /// </summary>
        /// <param name="url">请求URl</param>
        /// <param name="dic">请求字典</param>
        /// <returns></returns>
        public RequestResult Request_Body_FormData(string url, Dictionary<string, string> heads, Dictionary<string, object> dic, MethodType method = MethodType.POST)
        {
            // The dictionary is encoded with the query-string builder, then the leading '?' is
            // dropped from the form body. For example,
            // {a:1} gives "a=1".
            string postContent = ParameterStr(dic);
            if (postContent.StartsWith("?")) postContent = postContent.Substring(1);
            // ContentLength below uses the UTF-8 byte count rather than the string length, so
            // multi-byte characters in keys or values are counted correctly.
            byte[] bufferContent = Encoding.UTF8.GetBytes(postContent);

            HttpWebRequest request = null;

            if (url.StartsWith("https"))
            {
                ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(CheckValidationResult); ;
                request = (HttpWebRequest)WebRequest.CreateDefault(new Uri(url));
            }

            else
            {
                request = (HttpWebRequest)WebRequest.Create(url);
            }



            SetHttpWebRequestHeaders(ref request, heads);
            request.ContentType = "application/x-www-form-urlencoded;charset=UTF-8";
            // The verb is fixed to POST whatever method is passed. method only reaches the log
            // calls and CatchProcessorLog.
            request.Method = "POST";
            //设置请求流长度
            request.ContentLength = bufferContent.Length;

            //取请求流
            var bodyRequestStream = request.GetRequestStream();
            //将请求参数序列化到请求流中
            bodyRequestStream.Write(bufferContent, 0, bufferContent.Length);

            //请求响应结果
            HttpWebResponse response = null;
            //响应结果
            RequestResult result = null;

            //获取服务器返回
            response = (HttpWebResponse)request.GetResponse();

            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            // GetResponse above sits outside any try in this method. Network errors and statuses
            // that throw WebException therefore propagate to the caller instead of becoming a
            // failed RequestResult.
            if (statusCode.Equals(200))
            {
                try
                {
                    result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
                }
                catch (Exception exp) { CatchProcessorLog(ref result, url, method, exp); }

                // If reading the body threw, result comes from CatchProcessorLog with a null
                // Result. Concatenating null gives an empty string, so the log line is still
                // built.
                WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求成功:{Environment.NewLine}响应结果:" + result.Result);
            }
            else
            {
                CatchProcessorLog(ref result, url, method);
            }


            return result;
        }
        #endregion

        #region 文件上传或下载
        #region 单文件上传

        /// <summary>
        /// 上传文件
        /// </summary>
        /// <param name="url"></param>
        /// <param name="filePath"></param>
        /// <param name="callback"></param>
        public void UploadFile(string url, string filePath, Action<RequestResult> callback)
        {
            //待上传文件参数
            var file = new UploadFileInfo("file\"; filename=\"" + ICommon.Utils.SHA1(filePath) + Path.GetExtension(filePath), filePath);
            // The key built above contains a closing quote and its own filename parameter. When
            // MultipleUploadFile wraps it in name="...", the part header reads name="file";
            // filename="<SHA1><ext>", followed by a second filename taken from FileNameValue.
            var enumble = new[] { file };
            // UTF-8 is captured here and reapplied after deserialization, because Encoding is left
            // unset in the model that is serialized to JSON.
            var encoding = Encoding.UTF8;
            //转换为json字符串
            string jsonModel = JsonConvert.SerializeObject(new MultipleUploadParameter { Url = url, FileList = new List<UploadFileInfo>(enumble), PostParameters = new Dictionary<string, string>() });

            // The model crosses to the new thread as a JSON string and is rebuilt there. The
            // thread is a foreground thread, so it keeps the process alive until the upload and
            // the callback finish.
            new Thread((e) =>
            {
                var model = e as string;

                if (string.IsNullOrWhiteSpace(model))
                {
                    callback(new RequestResult() { IsSuccess = false, Result = "请求参数不能为空" });
                    return;
                }

                //请求url
                var mp = JsonConvert.DeserializeObject<MultipleUploadParameter>(model);
                // MultipleUploadFile encodes every part header with uploadModel.Encoding, so this
                // must be set before the call.
                mp.Encoding = encoding;

                //调用上传
                RequestResult uploadResult = null;
                try
                {
                    // Headers are passed as null, and SetHttpWebRequestHeaders adds nothing for a
                    // null dictionary.
                    uploadResult = MultipleUploadFile(mp.Url, null, mp);
                }
                catch (Exception ex)
                {
                    // Exceptions raised before GetResponse inside MultipleUploadFile, such as a
                    // missing file, become a failed result here. Because of this, the callback
                    // receives a non-null result.
                    CatchProcessorLog(ref uploadResult, mp.Url, MethodType.POST, ex);
                }
                // The callback runs on the worker thread, not on the thread that called
                // UploadFile. UI code must marshal back to its own thread itself.
                callback(uploadResult);
            }).Start(jsonModel);

        }

        /// <summary>
        /// 执行文件通用上传方法
        /// </summary>
        /// <param name="uploadUrl"></param>
        /// <param name="heads"></param>
        /// <param name="fileInfo"></param>
        /// <returns></returns>
        public RequestResult UploadFile(string url, Dictionary<string, string> heads, byte[] fileInfo)
        {
            #region 全局函数声明

            HttpWebRequest request = null;
            HttpWebResponse response = null;
            //响应结果
            RequestResult result = null;

            //取请求流
            Stream stream;
            MemoryStream stMemory;

            // The boundary is 15 dashes plus the current tick count in hex. For example, ticks
            // 0x1A2B give "---------------1a2b". It must not occur inside the file bytes.
            string boundary = "---------------" + DateTime.Now.Ticks.ToString("x");
            #endregion


            //根据URL创建httpWebRequest对象
            #region 根据URL创建httpWebRequest对象
            if (url.StartsWith("https"))
            {
                ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(CheckValidationResult); ;
                request = (HttpWebRequest)WebRequest.CreateDefault(new Uri(url));
            }

            else
            {
                request = (HttpWebRequest)WebRequest.Create(url);
            }


            SetHttpWebRequestHeaders(ref request, heads);
            request.Method = "POST";

            //定义请求contentType
            request.ContentType = "multipart/form-data;charset=UTF-8; boundary=" + boundary;


            //取请求流
            stream = request.GetRequestStream();

            //设置编码格式
            stMemory = new MemoryStream();
            #endregion

            #region 组装请求实体

            byte[] responses;

            // The part name is the SHA1 of the bytes plus ".png", and the Content-Type is fixed to
            // image/png whatever the bytes contain. No filename parameter is sent for this part.
            var headerWebTemplate = $"--{boundary}\r\nContent-Disposition: form-data; name=\"{ICommon.Utils.SHA1(fileInfo)}.png\"\r\nContent-Type: image/png\r\n\r\n";
            responses= Encoding.UTF8.GetBytes(headerWebTemplate);
            stream.Write(responses, 0, responses.Length);
            // The raw bytes follow the blank line directly. The CRLF at the start of
            // endBoundaryBytes is what ends the content.
            stream.Write(fileInfo, 0, fileInfo.Length);

            // The leading CRLF closes the file part, and the trailing "--" tells the server that
            // no further parts follow.
            byte[] endBoundaryBytes = Encoding.UTF8.GetBytes("\r\n--" + boundary + "--\r\n");
            stream.Write(endBoundaryBytes, 0, endBoundaryBytes.Length);

            #endregion

            //请求完成一定要关闭流
            stream.Close();
            stMemory.Close();

            #region 请求服务器响应资源
            try
            {
                //获取服务器返回
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException ex)
            {
                // Only WebException is caught here. Any other exception type from GetResponse
                // propagates to the caller.
                CatchProcessorLog(ref result, url, MethodType.POST, ex);
                return result;
            }
            #endregion

            #region 请求失败

            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            // Reached only for statuses that GetResponse did not throw on. Any status other than
            // 200 is logged with its description and returns the upload-failed message.
            if (response.StatusCode != System.Net.HttpStatusCode.OK)
            {
                WriterLog(request.Address.ToString(), MethodType.POST,
                    $"{{{url}}} 请求失败:{Environment.NewLine}{{{response.StatusCode}}}:{response.StatusDescription}");

                // On failure Result is null and Message carries the text, so callers should read
                // Message rather than Result.
                return result = new RequestResult() { IsSuccess = false, Result = null, Message = "上传失败,请重试" };
            }
            #endregion


            //请求成功
            result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
            WriterLog(request.Address.ToString(), MethodType.POST, $"{{{url}}} 请求成功:{Environment.NewLine}响应结果:" + result.Result);
            return result;
        }

        /// <summary>
        /// 执行单多文件上传
        /// </summary>
        /// <param name="uploadUrl"></param>
        /// <param name="filePath"></param>
        /// <returns></returns>
        public RequestResult SingleUploadFile(string url, Dictionary<string, string> heads, string filePath)
        {
            #region 全局函数声明

            HttpWebRequest request = null;
            HttpWebResponse response = null;
            //响应结果
            RequestResult result = null;

            //取请求流
            Stream stream;
            MemoryStream stMemory;
            string boundary = "---------------" + DateTime.Now.Ticks.ToString("x");
            #endregion


            //根据URL创建httpWebRequest对象
            #region 根据URL创建httpWebRequest对象
            if (url.StartsWith("https"))
            {
                ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(CheckValidationResult); ;
                request = (HttpWebRequest)WebRequest.CreateDefault(new Uri(url));
            }

            else
            {
                request = (HttpWebRequest)WebRequest.Create(url);
            }


            SetHttpWebRequestHeaders(ref request, heads);
            request.Method = "POST";

            //定义请求contentType
            request.ContentType = "multipart/form-data; boundary=" + boundary;


            //取请求流
            stream = request.GetRequestStream();

            //设置编码格式
            stMemory = new MemoryStream();
            #endregion

            #region 组装请求实体
            // The existence check runs after the request stream has already been obtained. A
            // missing file returns this failure without writing any body.
            if (!File.Exists(filePath))
            {
                WriterLog(request.Address.ToString(), MethodType.POST, $"{{{url}}} 请求失败:{Environment.NewLine}{{{filePath}}}:文件不存在");

                return result = new RequestResult() { IsSuccess = false, Result = null, Message = "文件不存在" };
            }

            byte[] responses;
            //获取文件的相对路径
            var fileName = $"{ICommon.Utils.SHA1(File.ReadAllBytes(filePath))}{Path.GetExtension(filePath)}";
            //文件头
            var fileHead = $"--{boundary}\r\nContent-Disposition: form-data; name=\"file\"; filename=\"{fileName}\"\r\nContent-Type: {GetMimeType(Path.GetExtension(fileName))}\r\n\r\n";
            // The filename sent is the SHA1 of the whole file's content plus its original
            // extension, so identical files get identical names. Producing it reads the whole file
            // once before the file is streamed again below.
            responses = Encoding.UTF8.GetBytes(fileHead);
            //先发送文件头参数行
            stMemory.Write(responses, 0, responses.Length);


            //开始传输上传文件
            using (var fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read))
            {
                // The file is copied in 1 KB chunks into stMemory. The complete multipart body,
                // file included, is held in memory before being written to the request stream in a
                // single call.
                var buffer = new byte[1024];
                var bytesRead = 0;

                ///直到接收数据长度等于0代表数据接收完成
                while ((bytesRead = fileStream.Read(buffer, 0, buffer.Length)) != 0)
                {
                    stMemory.Write(buffer, 0, bytesRead);
                }
            }

            //发送文件结束标识
            byte[] endBoundaryBytes = Encoding.UTF8.GetBytes("\r\n--" + boundary + "--\r\n");
            // The end boundary is appended to the in-memory body, so formData below already holds
            // the complete multipart payload.
            stMemory.Write(endBoundaryBytes, 0, endBoundaryBytes.Length);

            //生成一个内存的字节数组
            byte[] formData = stMemory.ToArray();
            //通过流临时发送
            stream.Write(formData, 0, formData.Length);
            #endregion

            //请求完成一定要关闭流
            stream.Close();
            stMemory.Close();

            #region 请求服务器响应资源
            try
            {
                //获取服务器返回
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                CatchProcessorLog(ref result, url, MethodType.POST, ex);
                return result;
            }
            #endregion

            #region 请求失败
            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            // Only 200 counts as success. A non-throwing status such as 204 is logged and reported
            // as an upload failure.
            if (response.StatusCode != System.Net.HttpStatusCode.OK)
            {
                WriterLog(request.Address.ToString(), MethodType.POST, $"{{{url}}} 请求失败:{Environment.NewLine}{{{response.StatusCode}}}:{response.StatusDescription}");

                return result = new RequestResult() { IsSuccess = false, Result = null, Message = "上传失败,请重试" };
            }
            #endregion

            #region 请求成功
            //请求成功
            result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
            WriterLog(request.Address.ToString(), MethodType.POST, $"{{{url}}} 请求成功");
            #endregion

            return result;
        }

        /// <summary>
        /// 获取文件扩展名对应的MimeType类型
        /// </summary>
        /// <param name="extension">文件扩展名</param>
        /// <returns>*/</returns>
        private static string GetMimeType(string extension)
        {
            // ToLower makes the match case-insensitive. For example, ".JPG" gives image/jpeg,
            // while ".gif" or an empty extension gives application/octet-stream.
            if (extension.ToLower().Equals(".png"))
                return "image/png";

            else if (extension.ToLower().Equals(".jpg"))
                return "image/jpeg";

            else if (extension.ToLower().Equals(".jpeg"))
                return "image/jpeg";

            else if (extension.ToLower().Equals(".mp3"))
                return "audio/mpeg";

            else if (extension.ToLower().Equals(".mp4"))
                return "video/mp4";

            else
                return "application/octet-stream";
        }

        /// <summary>
        /// 设置请求Header
        /// </summary>
        /// <param name="request"></param>
        /// <param name="heads"></param>
        private void SetHttpWebRequestHeaders(ref HttpWebRequest request, Dictionary<string, string> heads)
        {
            // Null or empty heads add nothing. Headers.Add appends to a header that is already
            // present instead of replacing it.
            if (heads != null && heads.Count > 0)
            {
                foreach (var item in heads) request.Headers.Add(item.Key, item.Value);
            }


        }
        #endregion

        #region 多文件表单上传
        /// <summary>
        /// 多文件上传
        /// </summary>
        /// <param name="url">目标请求url</param>
        /// <param name="heads">通用Header</param>
        /// <param name="uploadModel">参数集合</param>
        /// <param name="method">请求类型:仅支持POST,PUT方式</param>
        /// <returns>请求响应结果</returns>
        public RequestResult MultipleUploadFile(string url, Dictionary<string, string> heads, MultipleUploadParameter uploadModel, MethodType method = MethodType.POST)
        {
            #region 全局函数声明

            HttpWebRequest request = null;
            HttpWebResponse response = null;
            //响应结果
            RequestResult result = null;

            Stream stream;
            MemoryStream stMemory;
            // The boundary is built the same way as in UploadFile: dashes plus the hex tick count,
            // fresh for each call.
            string boundary = "---------------" + DateTime.Now.Ticks.ToString("x");
            #endregion



            //根据URL创建httpWebRequest对象
            request = (HttpWebRequest)WebRequest.Create(url);
            SetHttpWebRequestHeaders(ref request, heads);
            // No ContentLength is set. With default write buffering, HttpWebRequest holds the
            // whole body in memory and sends it when GetResponse is called.
            request.Method = method.ToString();
            //定义请求contentType
            request.ContentType = "multipart/form-data; boundary=" + boundary;

            //取请求流
            stream = request.GetRequestStream();
            stMemory = new MemoryStream();
            #region 组装请求实体

            //组装Body表单请求参数
            if (uploadModel.PostParameters.Count > 0)
            {
                //构造参数
                foreach (var key in uploadModel.PostParameters.Keys)
                {
                    //参数头
                    var headerTemplate = $"--{boundary}\r\nContent-Disposition: form-data; name=\"{key}\"\r\n\r\n{uploadModel.PostParameters[key]}\r\n";
                    //与传入的编码格式字符集保持一致
                    var reponses = uploadModel.Encoding.GetBytes(headerTemplate);
                    //先发送参数行,表明这个是参数
                    stream.Write(reponses, 0, reponses.Length);
                }
            }


            FileStream fileStream ;
            int bytesRead = 0;
            // One shared 1 KB buffer is reused for every file in the loop below.
            int maxBytes = 1024;
            byte[] buffer = new byte[maxBytes];

            //构造Body请求文件
            if (uploadModel.FileList.Count >0)
            {
                // Each file gets its own part header, then its bytes. Files come after all form
                // fields, in FileList order.
                foreach (var fileInfo in uploadModel.FileList)
                {
                    //文件头
                    string fileHead = $"--{boundary}\r\nContent-Disposition: form-data; name=\"{fileInfo.FileNameKey}\"; filename=\"{fileInfo.FileNameValue}\"\r\nContent-Type: {GetMimeType(Path.GetExtension(fileInfo.FilePath))}\r\n\r\n";
                    // Part headers use uploadModel.Encoding, while the end boundary below always
                    // uses UTF-8. For ASCII headers both produce the same bytes.
                    var fileResponses = uploadModel.Encoding.GetBytes(fileHead);
                    //先发送文件头参数行
                    stream.Write(fileResponses, 0, fileResponses.Length);

                    //开始传输上传文件
                   using(fileStream = new FileStream(fileInfo.FilePath, FileMode.Open, FileAccess.Read))
                       while ((bytesRead = fileStream.Read(buffer, 0, buffer.Length)) != 0)//直到接收数据长度等于0代表数据接收完成
                           stream.Write(buffer, 0, bytesRead);

                    //clear
                    fileStream.Close();
                    fileStream.Dispose();
                    fileStream = null;
                }

            }

            //发送文件结束标识
            byte[] endBoundaryBytes = Encoding.UTF8.GetBytes("\r\n--" + boundary + "--\r\n");
            // The end boundary is written after every field and file, so an empty PostParameters
            // and an empty FileList still give a body made of this line alone.
            stream.Write(endBoundaryBytes, 0, endBoundaryBytes.Length);
            #endregion

            //请求完成一定要关闭流
            stream.Close();
            stMemory.Close();

            #region 请求服务器响应资源
            try
            {
                //获取服务器返回
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                // This catch also receives 4xx and 5xx replies, because GetResponse throws
                // WebException for them.
                CatchProcessorLog(ref result, url, method, ex);
                return result;
            }

            #region 请求失败

            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            // Reached only for statuses that did not throw. Any value other than 200 is logged and
            // reported as an upload failure.
            if (statusCode != 200)
            {
                WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求失败:{Environment.NewLine}{{{response.StatusCode}}}:{response.StatusDescription}");

                return result = new RequestResult() { IsSuccess = false, Result = null, Message = "上传失败,请重试" };
            }
            #endregion

            #region 请求成功
            //请求成功
            result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
            WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求成功:{Environment.NewLine}响应结果:" + result.Result);
            #endregion
            #endregion

            return result;
        }

        /// <summary>
        /// 多文件上传
        /// </summary>
        /// <param name="url">目标请求url</param>
        /// <param name="heads">通用Header</param>
        /// <param name="uploadModel">参数集合</param>
        /// <param name="method">请求类型:仅支持POST,PUT方式</param>
        /// <returns>请求响应结果</returns>
        public RequestResult MultipleUploadFile2(string url, Dictionary<string, string> heads, MultipleUploadParameter uploadModel, MethodType method = MethodType.POST)
        {
            #region 全局函数声明

            HttpWebRequest request = null;
            HttpWebResponse response = null;
            //响应结果
            RequestResult result = null;

            Stream stream;
            MemoryStream stMemory;
            // The body is built exactly as in MultipleUploadFile; the status check below compares
            // the enum instead of the integer.
            string boundary = "---------------" + DateTime.Now.Ticks.ToString("x");
            #endregion



            //根据URL创建httpWebRequest对象
            request = (HttpWebRequest)WebRequest.Create(url);
            SetHttpWebRequestHeaders(ref request, heads);
            request.Method = method.ToString();
            //定义请求contentType
            request.ContentType = "multipart/form-data; boundary=" + boundary;

            //取请求流
            stream = request.GetRequestStream();
            stMemory = new MemoryStream();
            #region 组装请求实体

            //组装Body表单请求参数
            if (uploadModel.PostParameters.Count > 0)
            {
                //构造参数
                foreach (var key in uploadModel.PostParameters.Keys)
                {
                    //参数头
                    var headerTemplate = $"--{boundary}\r\nContent-Disposition: form-data; name=\"{key}\"\r\n\r\n{uploadModel.PostParameters[key]}\r\n";
                    //与传入的编码格式字符集保持一致
                    var reponses = uploadModel.Encoding.GetBytes(headerTemplate);
                    //先发送参数行,表明这个是参数
                    stream.Write(reponses, 0, reponses.Length);
                }
            }


            FileStream fileStream;
            int bytesRead = 0;
            int maxBytes = 1024;
            byte[] buffer = new byte[maxBytes];

            //构造Body请求文件
            if (uploadModel.FileList.Count > 0)
            {
                // The name must be unique for each file when several are sent; that is why
                // FileNameKey comes from each UploadFileInfo.
                foreach (var fileInfo in uploadModel.FileList)
                {
                    //文件头
                    
                    ///content-disposition==>指定此字段是有文件的二进制字段，既传递文件二进制流
                    ///name==>字段名参数,多文件上传必须保证唯一,对应`Request.Files[key]`
                    ///filename==>上传的文件名称
                    ///content-type==>文件资源类型,确保资源服务器能够正常识别流资源
                    string fileHead = $"--{boundary}\r\nContent-Disposition: form-data; name=\"{fileInfo.FileNameKey}\"; filename=\"{fileInfo.FileNameValue}\"\r\nContent-Type: {GetMimeType(Path.GetExtension(fileInfo.FilePath))}\r\n\r\n";
                    var fileResponses = uploadModel.Encoding.GetBytes(fileHead);
                    //先发送文件头参数行
                    stream.Write(fileResponses, 0, fileResponses.Length);

                    //开始传输上传文件
                    using (fileStream = new FileStream(fileInfo.FilePath, FileMode.Open, FileAccess.Read))
                        while ((bytesRead = fileStream.Read(buffer, 0, buffer.Length)) != 0)//直到接收数据长度等于0代表数据接收完成
                            stream.Write(buffer, 0, bytesRead);

                    //clear
                    fileStream.Close();
                    fileStream.Dispose();
                    fileStream = null;
                }

            }

            //发送文件结束标识
            byte[] endBoundaryBytes = Encoding.UTF8.GetBytes("\r\n--" + boundary + "--\r\n");
            stream.Write(endBoundaryBytes, 0, endBoundaryBytes.Length);
            #endregion

            //请求完成一定要关闭流
            stream.Close();
            stMemory.Close();

            #region 请求服务器响应资源
            try
            {
                //获取服务器返回
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                CatchProcessorLog(ref result, url, method, ex);
                return result;
            }

            #region 请求失败

            //获取HTTP返回状态码
              var statusCode = ((HttpWebResponse)response).StatusCode;

            // Comparing against HttpStatusCode.OK is equivalent to statusCode != 200 in
            // MultipleUploadFile.
            if (statusCode != System.Net.HttpStatusCode.OK)
            {
                WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求失败:{Environment.NewLine}{{{response.StatusCode}}}:{response.StatusDescription}");

                return result = new RequestResult() { IsSuccess = false, Result = null, Message = "上传失败,请重试" };
            }
            #endregion

            #region 请求成功
            //请求成功
            result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };
            WriterLog(request.Address.ToString(), method, $"{{{url}}} 请求成功:{Environment.NewLine}响应结果:" + result.Result);
            #endregion
            #endregion

            return result;
        }

        /// <summary>
        /// 执行多文件上传
        /// </summary>
        /// <param name="url">目标api接口url</param>
        /// <param name="heads">请求header参数</param>
        /// <param name="uploadModel">请求参数,包括body和form参数</param>
        /// <param name="method">请求method类型:POST或PUT</param>
        /// <returns></returns>
        public RequestResult MultipleUploadFile1(string url, Dictionary<string, string> heads, MultipleUploadParameter uploadModel, MethodType method = MethodType.POST)
        {
            #region 全局函数声明

            //请求响应对象
            RequestResult result = null;

            //请求边界符,帮助api网关分析,分隔请求参数
            string boundary = "---------------" + DateTime.Now.ToString("");
            #endregion

            #region 生成http请求体

            //生成表单请求体
            var formItemTemplate = "--{0}\r\nContent-Disposition: form-data; name=\"{1}\"\r\n\r\n{2}\r\n";
            //生成文件请求体
            var fileTemplate = "--{0}\r\nContent-Disposition: form-data; name=\"{1}\"; filename=\"{2}\"\r\nContent-Type:{3}\r\n\r\n";
            //格式化post请求参数流
            StringBuilder sb = new StringBuilder();
            //组装Body表单请求参数
            if (uploadModel.PostParameters.Count > 0)
            {
                foreach (var key in uploadModel.PostParameters.Keys)
                {
                    // Each form field becomes one complete part carrying its value and a trailing
                    // CRLF, all collected in sb before any bytes are produced.
                    sb.Append(string.Format(formItemTemplate, boundary, key, uploadModel.PostParameters[key]));
                }
            }

            //组装Body表单请求文件参数
            if (uploadModel.FileList.Count > 0)
            {
                foreach (var key in uploadModel.FileList)
                {
                    // This first pass adds a part header for each file, naming FileNameKey with
                    // the full FilePath as filename, but writes no file bytes. The content is
                    // appended in the second pass below under a separate header.
                    sb.Append(string.Format(fileTemplate, boundary, key.FileNameKey, key.FilePath, GetMimeType(Path.GetExtension(key.FilePath))));
                }
            }
            #endregion

            #region 请求实体转换为byte数组
            ///请求实体
            byte[] postData;
            ///文件头字节数组
            byte[] fileHeadBytes;
            ///尾字节数组
            byte[] endBoundaryBytes;
            //POST请求参数转换为byte数组
            byte[] bodyBytes = uploadModel.Encoding.GetBytes(sb.ToString());
            //将formData请求内容压入请求实体
            postData = new byte[bodyBytes.Length];
            // postData starts as a copy of the encoded text parts. Each later step replaces it
            // with a larger array holding everything so far.
            Buffer.BlockCopy(bodyBytes, 0, postData, 0, bodyBytes.Length);
            #endregion

            #region 将文件表单压入字节数组
            if (uploadModel.FileList.Count > 0)
            {
                //开始读取上传的文件数据
                FileStream fileStream = null;
                byte[] buffer;

                foreach (var key in uploadModel.FileList)
                {
                    // fileHeadBytes snapshots everything built so far, so postData can be
                    // reallocated with the new header appended after it.
                    fileHeadBytes = new byte[postData.Length];
                    Buffer.BlockCopy(postData, 0, fileHeadBytes, 0, postData.Length);

                    //设置文件头数组
                    string fileHeaderData = $"--{boundary}\r\nContent-Disposition: form-data; name=\"file\"; filename=\"{Path.GetFileName(key.FilePath)}\"\r\nContent-Type: {GetMimeType(Path.GetExtension(key.FilePath))}\r\n\r\n";
                    // The second header uses the fixed field name "file" and only the file's name,
                    // not its path.
                    byte[] fileHeaderBufferData = uploadModel.Encoding.GetBytes(fileHeaderData);

                    //释放formData表单数组
                    postData = null;
                    // Concatenation by reallocation. For example, 300 bytes so far plus a 120-byte
                    // header gives a 420-byte postData.
                    postData = new byte[fileHeadBytes.Length + fileHeaderBufferData.Length];
                    Buffer.BlockCopy(fileHeadBytes, 0, postData, 0, fileHeadBytes.Length);
                    Buffer.BlockCopy(fileHeaderBufferData, 0, postData, fileHeadBytes.Length, fileHeaderBufferData.Length);

                    //暂存已读取的文件实体
                    var tempbuffer = new byte[postData.Length];

                    fileStream = new FileStream(key.FilePath, FileMode.Open, FileAccess.Read);

                    //缓冲大小和Buffer大小保持一致
                    var bufferSize = 1024;
                    int byteRead = 0;
                    buffer = new byte[bufferSize];
                    buffer = null;
                    buffer = new byte[bufferSize];

                    fileHeadBytes = null;
                    // This snapshot includes the header just added, so the read loop appends file
                    // bytes after it.
                    fileHeadBytes = new byte[postData.Length];
                    Buffer.BlockCopy(postData, 0, fileHeadBytes, 0, postData.Length);

                    //循环读取文件数据
                    while ((byteRead = fileStream.Read(buffer, 0, bufferSize)) != 0)
                    {
                        tempbuffer = null;
                        //将临时文件数组大小设置为缓冲区中实际读取的大小
                        tempbuffer = new byte[byteRead];

                        //将数据堆积到临时数组
                        Buffer.BlockCopy(buffer, 0, tempbuffer, 0, tempbuffer.Length);
                        //扩展可使用的文件内容数组大小
                        postData = null;
                        // Each read grows the array by the bytes actually read. For a 2,500-byte
                        // file after a 420-byte prefix, the reads of 1024, 1024 and 452 bytes give
                        // arrays of 1444, 2468 and 2920 bytes.
                        postData = new byte[fileHeadBytes.Length + tempbuffer.Length];

                        Buffer.BlockCopy(fileHeadBytes, 0, postData, 0, fileHeadBytes.Length);
                        //将缓冲区数组中的数据输入到post数组中
                        //buffer写入post缓冲区的位置，默认从buffer数组的0位置写入;2:写入数据的长度
                        Buffer.BlockCopy(tempbuffer, 0, postData, fileHeadBytes.Length, tempbuffer.Length);

                        //保留已读取的数据,供下次扩展
                        fileHeadBytes = postData;
                    }

                    //clear
                    buffer = null;
                    // The file is released after each iteration, so one handle is open at a time.
                    fileStream.Dispose();
                    fileStream = null;
                }
            }

            endBoundaryBytes = new byte[uploadModel.Encoding.GetBytes("\r\n--" + boundary + "--\r\n").Length];
            // The end boundary uses uploadModel.Encoding here, so Encoding must be non-null for
            // this method, even when there are no fields or files.
            endBoundaryBytes = uploadModel.Encoding.GetBytes("\r\n--" + boundary + "--\r\n");

            // With no files, postData holds only the form fields. With neither fields nor files it
            // is empty, and the body is just the closing boundary.
            bodyBytes = new byte[postData.Length + endBoundaryBytes.Length];

            //赋值原始表单post数组请求参数字符
            Buffer.BlockCopy(postData, 0, bodyBytes, 0, postData.Length);
            //在原文件和表单数据的尾部追加尾部文件
            Buffer.BlockCopy(endBoundaryBytes, 0, bodyBytes, postData.Length, endBoundaryBytes.Length);
            #endregion


            //调用API接口执行上传
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            SetHttpWebRequestHeaders(ref request, heads);
            request.Method = method.ToString();
            // The boundary is quoted because an empty format string formats the date and time the
            // same way ToString() does, which can include spaces, slashes and colons.
            request.ContentType = "multipart/form-data; boundary=\"" + boundary + "\"";
            // The body is fully assembled, so an exact ContentLength can be sent before the stream
            // is written.
            request.ContentLength = bodyBytes.Length;
            // Disposing the request stream completes the upload body before GetResponse is called.
            using (var requestStream = request.GetRequestStream())
                requestStream.Write(bodyBytes, 0, bodyBytes.Length);
            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                CatchProcessorLog(ref result, url, method, ex);
                return result;
            }
            if ((int)response.StatusCode != 200)
            {
                CatchProcessorLog(ref result, url, method);
                return result;
            }
            // Unlike the other upload methods, this path writes no log on success.
            result = new RequestResult { IsSuccess = true, Result = response.GetResponseStream().ReadToString(Encoding.UTF8) };

            return result;
        }

        #endregion

        #region 异步下载

        /// <summary>
        /// Runs DowloadFile on a thread-pool task with no headers. Exceptions that escape
        /// DowloadFile, such as those from the copies in its finally block, fault the returned
        /// task.
        /// </summary>
        public Task<RequestResult> DowloadFile_Task(string url, string filePath) => Task.Factory.StartNew<RequestResult>(() =>
        {
            return DowloadFile(url, filePath);
        });
        #endregion

        #region 下载单个文件
        /// <summary>
        /// 下载文件
        /// </summary>
        /// <param name="url"></param>
        /// <param name="filePath">下载文件的包命,需要携带保存文件的后缀名</param>
        /// <returns></returns>
        public RequestResult DowloadFile(string url, string filePath, Dictionary<string, string> heads = null)
        {
            #region 全局函数声明

            HttpWebRequest request = null;
            HttpWebResponse response = null;
            RequestResult result = null;
            #endregion

            //根据URL创建httpWebRequest对象
            request = (HttpWebRequest)WebRequest.Create(url);
            // With decompression turned off, a gzip- or deflate-encoded response is saved byte for
            // byte as received, still compressed.
            request.AutomaticDecompression = DecompressionMethods.None;

            // Same header handling as SetHttpWebRequestHeaders, written inline.
            if (heads != null && heads.Count > 0)
            {
                foreach (var item in heads)
                {
                    request.Headers.Add(item.Key, item.Value);
                }
            }

            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                CatchProcessorLog(ref result, url, MethodType.GET, ex);
                return result;
            }


            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;
            // Only 200 proceeds to saving; any other non-throwing status returns the generic
            // failure and leaves filePath untouched.
            if (statusCode != 200)
            {
                CatchProcessorLog(ref result, url, MethodType.GET);
                return result;
            }

            // The network stream is read inside the try below and released by response.Close in
            // the finally block.
            Stream netStream = response.GetResponseStream();

            // 缓冲文件路径
            string tempPath = Path.Combine(ICommon.FilesLoad.AssemblyDirectory, "CX_CSZDZ");

            //获取文件保存地址
            string fileSaveDir = Path.GetDirectoryName(filePath);

            //如果目标目录不存在,就新增
            if (!Directory.Exists(fileSaveDir)) Directory.CreateDirectory(fileSaveDir);

            //获取带下载文件名
            string fileName = Path.GetFileName(filePath);
            //设置缓冲文件件路径
            string tempFile = Path.Combine(tempPath, fileName);

            //如果目标文件不存在且已有缓冲文件,就先复制缓冲文件
            if (!File.Exists(filePath) && File.Exists(tempFile)) File.Copy(tempFile, filePath, true);

            // Set only after the whole response has been written to the temp file. The copy loop
            // in finally checks it, so a failed read never copies a partial temp file over
            // filePath.
            bool downloaded = false;
            try
            {
                //如果缓冲目录不存在,就新增
                if (!Directory.Exists(tempPath)) Directory.CreateDirectory(tempPath);

                //将响应流写入缓冲文件
                using (var fileStream = File.Create(tempFile))
                {
                    var buffer = new byte[1024];
                    var bytesRead = 0;

                    while ((bytesRead = netStream.Read(buffer, 0, buffer.Length)) != 0)
                        fileStream.Write(buffer, 0, bytesRead);
                }
                downloaded = true;
            }
            catch (Exception exp)
            {
                // request.Address may differ from url after redirects, since it reports the
                // address of the request that was actually sent.
                WriterLog(request.Address.ToString(), MethodType.GET, $"{{{url}}} 请求失败:{{{exp.Message}}}");
                return result = new RequestResult { IsSuccess = false, Result = "下载文件失败", Message = $"失败原因:{exp.Message}" };

            }
            finally
            {
                // Abort and Close run on both paths, so the connection is released whether or not
                // writing the temp file succeeded.
                request.Abort();
                WriterLog(request.Address.ToString(), MethodType.GET, $"文件下载完毕,请求关闭");
                response.Close();
                // When the catch block has already returned, this assignment does not change the
                // value returned. The return expression was evaluated before finally ran, so the
                // caller still gets the failure result.
                result = new RequestResult { IsSuccess = true, Message = "文件下载成功", Result = filePath };

                // Only after a complete download. At most 5 attempts, 500 ms apart, so about 2.5 s in total. Each attempt copies
                // in place, then copies once more if the target now exists.
                var count = 6;
                while (downloaded)
                {
                    count -= 1;
                    if (count <= 0) break;
                    // This copy runs on the calling thread. Its exceptions are not caught by
                    // this method.
                    File.Copy(tempFile, filePath, true);

                    Thread.Sleep(500);

                    // A successful File.Copy creates filePath, so the first pass normally ends
                    // here after two copies and one 500 ms wait.
                    if (File.Exists(filePath))
                    {
                        File.Copy(tempFile, filePath, true);

                        break;
                    }
                    else continue;
                }


            }

            return result;
        }



        /// <summary>
        /// 执行bit下载文件
        /// </summary>
        /// <param name="url"></param>
        /// <param name="fileBytes"></param>
        /// <returns></returns>
        public RequestResult DowloadFile(string url, out byte[] fileBytes)
        {
            #region 全局函数声明
            RequestResult result = null;
            HttpWebResponse response;
            fileBytes = null;
            #endregion

            #region 请求服务器
            // For https the certificate callback is installed here, before the request in the try
            // block below is made.
            if (url.StartsWith("https"))
            {
                ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(CheckValidationResult); ;
                WebRequest.CreateDefault(new Uri(url));
            }

            //根据URL创建httpWebRequest对象
            else HttpWebRequest.Create(url);

            try
            {
                // No caller headers and no timeout are applied on this path; the request uses
                // WebRequest defaults.
                response = (HttpWebResponse)WebRequest.Create(url).GetResponse();
            }
            catch (Exception ex)
            {
                CatchProcessorLog(ref result, url, MethodType.GET, ex);
                return result;
            }


            #region 请求失败

            //获取HTTP返回状态码
            int statusCode = (int)((HttpWebResponse)response).StatusCode;

            if (statusCode != 200)
            {
                CatchProcessorLog(ref result, url, MethodType.GET);
                return result;
            }

            #region 请求成功

            // The whole body is buffered in memory and then copied into fileBytes.
            using (MemoryStream stream = new MemoryStream())
            using (Stream bStream = response.GetResponseStream())
            {
                bStream.CopyTo(stream);
                fileBytes = stream.ToArray();
            }

            // Result holds the same bytes decoded as UTF-8, so binary content turns into
            // replacement characters there. fileBytes keeps the exact data.
            return result = new RequestResult { IsSuccess = true, Result = Encoding.UTF8.GetString(fileBytes) };
            #endregion

            #endregion

            #endregion
        }

        /// <summary>
        /// 网络地址下载图片
        /// </summary>
        /// <param name="url">
        /// 下载图片地址
        /// </param>
        /// <returns>BitMap对象</returns>
        public System.Drawing.Bitmap DownloadToBitmap(string url)
        {
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
            // The timeout is in milliseconds, so 100000 means 100 seconds for the request.
            httpWebRequest.Timeout = 100000;
            // No try here: network errors and statuses that throw WebException propagate to the
            // caller.
            HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            Stream stream = httpWebResponse.GetResponseStream();
            System.Drawing.Bitmap bitmap;
            // A GDI+ Bitmap loaded from a stream needs that stream to stay open for its whole
            // lifetime. Copying it into a new Bitmap detaches the result, so the stream can be
            // closed below.
            using (var source = new System.Drawing.Bitmap(stream))
                bitmap = new System.Drawing.Bitmap(source);
            stream.Close();
            return bitmap;
        }
        #endregion
        #endregion

        #region 调试定位工具
        /// <summary>
        /// 拼接札判查询参数
        /// </summary>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public string ParameterStr(Dictionary<string, object> parameters)
        {
            string str = "";//定义一个空变量
            // A null dictionary gives an empty string, so Request_Params leaves the URL unchanged.
            if (parameters == null) return str;

            foreach (var p in parameters)
            {
                // Key and value are joined without encoding. The value goes through object
                // concatenation, so a null value gives "k=".
                str += "&" + p.Key + "=" + p.Value;
            }

            // For example, {a:1, b:2} builds "&a=1&b=2" and then becomes "?a=1&b=2". An empty
            // dictionary stays "", so no '?' is added.
            if (!string.IsNullOrWhiteSpace(str)) str = $"?{str.TrimStart('&')}";
            return str;
        }
        #endregion


        /// <summary>
        /// 写日志
        /// </summary>
        /// <param name="LogPath">日志路径</param>
        /// <param name="msg">日志消息</param>
        public void Writer(string LogPath, string msg)
        {

        }

        /// <summary>
        /// 获取当前IP地址
        /// </summary>
        /// <returns></returns>
        public string GetIP()
        {

            var ip = GetInternalIP();

            // GetInternalIP returns null in this class, so this yields an empty string rather than
            // null.
            if (!string.IsNullOrWhiteSpace(ip)) return ip;
            else return "";
        }
        #region 网络环境配置
        /// <summary>
        /// 修改网络配置\令网络socket支持多区间
        /// </summary>
        private static void ServicePointManagerConfig()
        {
            try
            {
                // The two protocol flags are OR-ed, which enables both. Any exception from the
                // assignment is swallowed, and the old setting stays in place.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
                          | SecurityProtocolType.Ssl3;

            }
            catch (Exception ex)
            {

            }
              // These settings are written on a separate thread, so requests started right after
              // this method returns may still see the old values.
              new Thread(() => {
                  ServicePointManager.DefaultConnectionLimit = 100;
                  ServicePointManager.Expect100Continue = false;
                  // A pooled connection is dropped after 3000 ms idle. With Expect100Continue off,
                  // bodies are sent without waiting for a 100-Continue reply.
                  ServicePointManager.MaxServicePointIdleTime = 3000;
                  ServicePointManager.UseNagleAlgorithm = false;
              }).Start();
        }
        #endregion

        #region 网络状态查询
        /// <summary>
        /// 获取本机网络连接状态
        /// </summary>
        /// <returns></returns>
        private static bool IsConnectedInternet()
        {

            // Returns true, so CatchProcessorLog never takes its offline branch.
            return true;
        }
        #endregion

        #region HTTP请求失败处理
        /// <summary>
        /// 请求失败底层处理
        /// </summary>
        /// <param name="result"></param>
        /// <param name="url"></param>
        /// <param name="method"></param>
        /// <param name="ex"></param>
        private void CatchProcessorLog(ref RequestResult result, string url, MethodType method, Exception ex = null)
        {
            // The anonymous object is used only to reach Environment.NewLine when the exception
            // message is built.
            var exp = new { Environment.NewLine, Type = "请求失败" };
            var logMessage = "";

            //网络连接失败
            if (!IsConnectedInternet())
            {
                logMessage = "网络连接失败";
                result = new RequestResult() { IsSuccess = false, Result = null, Message = "请检查网络连接情况" };
            }
            else
            {
                //判定代理网络是否正常
                if (WebRequest.GetSystemWebProxy().IsBypassed(new Uri("http://www.baidu.com")))
                {
                    // This branch depends only on the system proxy settings for the fixed probe
                    // URL, not on the failed request's URL or on its exception.
                    logMessage = "网络代理连接失败";
                    result = new RequestResult() { IsSuccess = false, Result = null, Message = "代理网络连接失败" };
                }
                else
                {
                    // Both branches give the caller the same Message. The exception text goes only
                    // into the log message.
                    if (ex == null)
                    {
                        logMessage = $"网络状况良好,请求异常";
                        result = new RequestResult() { IsSuccess = false, Result = null, Message = "请求异常" };
                    }
                    else
                    {
                        logMessage = $"网络状况良好,请求异常{exp.NewLine}异常原因:{ex}";
                        result = new RequestResult() { IsSuccess = false, Result = null, Message = "请求异常" };
                    }
                }
            }

            // The exception and the composed message both go to WriterLog, whose body is empty in
            // this class.
            WriterLog(url, method, logMessage, ex);
        }
        #endregion
        #region 失败日志
        /// <summary>
        /// 错误日志记录
        /// </summary>
        /// <param name="url"></param>
        /// <param name="method"></param>
        /// <param name="msg"></param>
        /// <param name="ex"></param>
        private void WriterLog(string url, MethodType method, string msg, Exception ex = null)
        {
        }
        #endregion

        #region 获取本机IP地址
        private string GetInternalIP()
        {
            // All three address helpers return null, so GetIP ends with an empty string.
            return null;
        }
        private string GetInternalIP1()
        {
            return null;
        }
        private string GetInternalIP2()
        {
            return null;
        }
        #endregion
    }
}

using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;

namespace HttpHelpers
{
    /// <summary>
    /// The plain string requests that the rule-library client (YunRuleAPI) makes: the reply body as
    /// text, sent with the client's cookies. A 4xx/5xx reply still gives its body; a request that
    /// reaches no server throws, as HttpWebRequest does.
    /// </summary>
    public partial class HttpHelperClient
    {
        private readonly CookieContainer _cookies;

        public HttpHelperClient()
        {
        }

        public HttpHelperClient(CookieContainer cookies)
        {
            _cookies = cookies;
        }

        /// <summary>
        /// Sends postData (when not empty) as the body; without a method, a body goes by POST and
        /// no body by GET. A "Content-Type" entry of headDic sets the content type, the others go
        /// out as headers.
        /// </summary>
        public string GetResponseStream(string url, string postData, Dictionary<string, string> headDic, string method = null)
        {
            string contentType = null;
            var heads = new Dictionary<string, string>();
            if (headDic != null)
            {
                foreach (var item in headDic)
                {
                    if (item.Key == "Content-Type") contentType = item.Value;
                    else heads.Add(item.Key, item.Value);
                }
            }
            return MakeRequest(url, postData, method ?? (string.IsNullOrEmpty(postData) ? "GET" : "POST"), contentType, heads, null, null);
        }

        public string MakeRequest(string url, string data, string method, string contentType, Dictionary<string, string> heads, string referer, Encoding encoding)
        {
            encoding = encoding ?? Encoding.UTF8;
            var request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = method;
            request.CookieContainer = _cookies ?? new CookieContainer();
            if (referer != null) request.Referer = referer;
            if (contentType != null) request.ContentType = contentType;
            SetHttpWebRequestHeaders(ref request, heads);

            if (!string.IsNullOrEmpty(data))
            {
                var body = encoding.GetBytes(data);
                request.ContentLength = body.Length;
                using (var stream = request.GetRequestStream())
                    stream.Write(body, 0, body.Length);
            }

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException ex) when (ex.Response != null)
            {
                response = (HttpWebResponse)ex.Response;
            }
            using (response)
                return response.GetResponseStream().ReadToString(encoding);
        }
    }

    /// <summary>Reads a reply stream to its end as text.</summary>
    public static class StreamExtensions
    {
        public static string ReadToString(this Stream stream, Encoding encoding)
        {
            using (var reader = new StreamReader(stream, encoding))
                return reader.ReadToEnd();
        }
    }
}

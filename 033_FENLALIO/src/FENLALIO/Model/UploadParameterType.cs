using Newtonsoft.Json;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Text;

namespace FENLALIO.Model
{
    /// <summary>
    /// Inputs for one multipart upload: target URL, the file field's key and value, the text
    /// encoding, the stream to send and extra form fields.
    /// </summary>
    public class UploadParameterType
    {
        public string Url { get; set; }
        public string FileNameKey { get; set; }
        public string FileNameValue { get; set; }
        public Encoding Encoding { get; set; }
        public Stream UploadStream { get; set; }
        public Dictionary<string, string> PostParameters { get; set; }
    }
}

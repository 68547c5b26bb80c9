using System;

namespace RaldaZa.NetExtension.IOExtension
{
    /// <summary>
    /// 自定义文件的文件头（文件类型标识、文件版本、密码）
    /// </summary>
    public class CustomFileHeader
    {
        private readonly string _password;
        public string Password
        {
            get { return _password; }
        }

        private readonly string _type;
        public string Type
        {
            get { return _type; }
        }

        private readonly Version _version;
        public Version Version
        {
            get { return _version; }
        }

        public CustomFileHeader(string password, string type, Version version)
        {
            _password = password ?? "";
            _type = type;
            _version = version;
        }
    }
}

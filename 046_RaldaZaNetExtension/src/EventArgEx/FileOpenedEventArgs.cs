/*
 * Event data pairing a file name with its data stream; the constructor rejects a blank name or a
 * null stream and stores the name trimmed.
 */
using System;
using System.IO;

namespace RaldaZa.NetExtension.EventArgEx
{
    /// <summary>压缩包打开后用于表示“文件名称”和“文件数据”的类型
    /// </summary>
    public class FileOpenedEventArgs : EventArgs
    {
        private readonly string _name;
        public string Name
        {
            get { return _name; }
        }

        private readonly Stream _file;
        public Stream File
        {
            get { return _file; }
        }

        public FileOpenedEventArgs(string name, Stream file)
        {
            // Whitespace-only names fail too; a name such as " a.txt " passes and is stored as
            // "a.txt".
            if (string.IsNullOrWhiteSpace(name)) throw new Exception("构造函数参数“name”不能为空！");
            if (file == null) throw new Exception("构造函数参数“file”不能为null！");

            _file = file;
            _name = name.Trim();
        }
    }
}

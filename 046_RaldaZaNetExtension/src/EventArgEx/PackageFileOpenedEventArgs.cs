using System;
using System.Collections.Generic;
using System.IO;

namespace RaldaZa.NetExtension.EventArgEx
{
    /// <summary>
    /// 文件包打开后，包中各数据文件的“相对路径”与“数据流”
    /// </summary>
    public class PackageFileOpenedEventArgs : EventArgs
    {
        private readonly Dictionary<string, Stream> _fileStreams;

        public Dictionary<string, Stream> FileStreams
        {
            get { return _fileStreams; }
        }

        public PackageFileOpenedEventArgs(Dictionary<string, Stream> fileStreams)
        {
            _fileStreams = fileStreams;
        }
    }
}

/*
 * Holds a file-list result: ZTFileModel carries a code, count, message and a list of ZTFiles
 * entries, and each entry can hold further ZTFiles in its children, so the list forms a tree.
 */
using System.Collections.Generic;

namespace FENLALIO.Model.ZTFile
{
    /// <summary>
    /// 返回的文件列表文件结构
    /// </summary>
    public class ZTFiles
    {
        public int row { get; set; }
        public string iuid { get; set; }
        public string fileName { get; set; }
        public int fileSize { get; set; }
        public string fileSuffix { get; set; }
        /// <summary>
        /// Nullable, so a missing type stays null rather than reading as 0.
        /// </summary>
        public int? fileType { get; set; }
        public string filePath { get; set; }
        public string versioncode { get; set; }
        public object turnPath { get; set; }
        public string statusType { get; set; }
        public string workType { get; set; }
        public string workTypeName { get; set; }
        public string suitplatform { get; set; }
        public string suitplatformName { get; set; }
        public string major { get; set; }
        public string majorName { get; set; }
        public string createTime { get; set; }
        public string imgFilePath { get; set; }
        public string label { get; set; }
        public string versionname { get; set; }
        public string versionlabel { get; set; }
        /// <summary>
        /// Same type as the parent, so nesting can go to any depth; with no initializer it stays
        /// null unless assigned.
        /// </summary>
        public List<ZTFiles> children { get; set; }
    }

    public class ZTFileModel
    {
        public int code { get; set; }
        public int count { get; set; }
        /// <summary>
        /// Top-level entries only; nested ones sit under each entry's children.
        /// </summary>
        public List<ZTFiles> data{ get; set; }
        public object twodata { get; set; }
        public string msg { get; set; }
    }
}

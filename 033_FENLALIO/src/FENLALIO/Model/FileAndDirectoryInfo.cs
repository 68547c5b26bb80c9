/*
 * Holds one file or folder entry as plain settable properties, and can turn it into a
 * FileDirectory that keeps only its ID, name and parent ID.
 */
using System;


using System.Linq.Expressions;

namespace FENLALIO.Model
{
    //文件或目录信息
    public class FileAndDirectoryInfo
    {
        private string _fileid;
        private string _filename;
        private string _filedirectoryparentid;
        private string _filetype;
        private DateTime _createtime;
        private DateTime _updatetime;
        private string _filesize;
        private string _fileextension;
        private int _orderby;
        private object _data;

        //文件或目录ID
        public string FileID { get; set; }
        //文件或目录名称
        public string FileName { get; set; }
        //所属目录ID
        public string FileDirectoryParentID { get; set; }
        //文件或目录类型 【0=目录，1=文件】
        public string FileType { get; set; }
        //创建时间
        public DateTime CreateTime { get; set; }
        //更新时间
        public DateTime UpdateTime { get; set; }
        //文件大小
        public String FileSize { get; set; }
        //文件扩展名
        public String FileExtension { get; set; }
        //排序
        public int OrderBy { get; set; }
        //数据对象
        public object Data { get; set; }

        /// <summary>
        /// Each call builds a new FileDirectory: FileID and FileName become the directory class ID
        /// and name, and the parent ID is copied. Type, times, size, extension, order and Data are
        /// dropped, so a file converts the same way as a folder.
        /// </summary>
        public FileDirectory ToFileDirectory()
        {
            var dir = new FileDirectory();
            dir.FileDirectoryClassID = FileID;
            dir.FileDirectoryClassName = FileName;
            dir.FileDirectoryParentID = FileDirectoryParentID;
            return dir;
        }

    }
}

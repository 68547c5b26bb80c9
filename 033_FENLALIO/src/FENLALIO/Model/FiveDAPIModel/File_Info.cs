/*
 * Describes one stored file by identifier, checksum, name, suffix, type, size, creation time and a
 * storage partition name. FamilyLibraryFileInfo uses two of these, one for the component file in
 * AnnexFile and one for the preview image in PictureAnnexFile. Every property simply reads or
 * writes its private field, so no value is checked or normalised here, and reference and nullable
 * members stay null until assigned.
 */
using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    public class File_Info
    {
        private Guid? _id;
        /// <summary>
        /// A Guid holds 16 bytes, the same length as an MD5 digest, so the checksum fits in this
        /// type; null means no checksum was supplied.
        /// </summary>
        private Guid? _md5;
        /// <summary>
        /// Name and Suffix are stored separately and never joined or compared here, so a Name may
        /// or may not already end with the suffix.
        /// </summary>
        private string _name;
        private string _suffix;
        private string _filetype;
        /// <summary>
        /// A double with no unit fixed by this class; it reads 0 when unset, the same as a
        /// genuinely empty file.
        /// </summary>
        private double _filesize;
        /// <summary>
        /// Reads as DateTime.MinValue until assigned.
        /// </summary>
        private DateTime _createdtime;
        /// <summary>
        /// Holds the partition name as given; nothing here checks that it names an existing store.
        /// </summary>
        private string _dbname;

        #region Entity

        /// <summary>
        /// 文件ID
        /// </summary>
        public Guid? ID
        {
            get
            {
                return _id;
            }
            set
            {
                _id = value;
            }
        }
        /// <summary>
        /// 文件MD5码
        /// </summary>
        public Guid? MD5
        {
            get
            {
                return _md5;
            }
            set
            {
                _md5 = value;
            }
        }
        /// <summary>
        /// 文件名
        /// </summary>
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }
        /// <summary>
        /// 文件名后缀
        /// </summary>
        public string Suffix
        {
            get
            {
                return _suffix;
            }
            set
            {
                _suffix = value;
            }
        }
        /// <summary>
        /// 文件类型
        /// </summary>
        public string FileType
        {
            get
            {
                return _filetype;
            }
            set
            {
                _filetype = value;
            }
        }
        /// <summary>
        /// 文件大小
        /// </summary>
        public double FileSize
        {
            get
            {
                return _filesize;
            }
            set
            {
                _filesize = value;
            }
        }
        public DateTime CreatedTime
        {
            get
            {
                return _createdtime;
            }
            set
            {
                _createdtime = value;
            }
        }
        /// <summary>
        /// 数据分库标识
        /// </summary>
        public string DBName
        {
            get
            {
                return _dbname;
            }
            set
            {
                _dbname = value;
            }
        }

        #endregion Entity
    }
}

/*
 * Plain data records for resource management: FileDetail describes one stored file, and
 * FileDirectory describes one directory entry. FileDetail holds the file's ID, name, size and
 * address. It also holds a set of temporary access credentials with endpoint, bucket and region, a
 * download address and an untyped payload. FileDirectory holds a class ID, name, parent ID, two
 * timestamps, a sort value and an untyped payload. Every property is a get/set pair over a private
 * field with no validation or cross-field check, so any value, null included, is stored and
 * returned unchanged. Neither class refers to the other, and no call order is needed: fields keep
 * their type defaults until set.
 */
namespace FENLALIO.Model
{
    #region 资源管理操作对象

    /// <summary>
    /// One file's metadata together with what is needed to reach it in storage. The three Temp_
    /// credential values and endpoint, bucketName and region are separate fields with no link
    /// enforced between them, so a caller must set all of them together for them to describe one
    /// storage location.
    /// </summary>
    public class FileDetail
    {
        private string fileId;
        private string fileName;
        /// <summary>
        /// Held as an int, so the largest size it can carry is 2,147,483,647, and the setter
        /// accepts zero or negative values without complaint.
        /// </summary>
        private int fileSize;
        private string fileUrl;
        /// <summary>
        /// tempAccessKeyId, tempAccessKeySecret and tempStsToken are stored as given and returned
        /// as given. No expiry or refresh is tracked, so a stale value stays in place until a
        /// caller overwrites it.
        /// </summary>
        private string tempAccessKeyId;
        private string tempAccessKeySecret;
        private string tempStsToken;
        private string endpointAddress;
        private string bucket;
        private string regionName;
        private string tempDownUrl;
        /// <summary>
        /// Typed as object, so any value fits, and readers must cast it back to whatever type the
        /// writer stored.
        /// </summary>
        private object data;
        public string FileID
        {
            // Every accessor in these classes carries NoInlining, which tells the JIT to keep it
            // as a real call instead of folding the field access into the caller. The result is
            // the same plain field read or write.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return fileId;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                fileId = value;
            }
        }
        public string FileName
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return fileName;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                fileName = value;
            }
        }
        public int FileSize
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return fileSize;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                fileSize = value;
            }
        }
        public string FileUrl
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return fileUrl;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                fileUrl = value;
            }
        }
        public string Temp_accessKeyId
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return tempAccessKeyId;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                tempAccessKeyId = value;
            }
        }
        public string Temp_accessKeySecret
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return tempAccessKeySecret;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                tempAccessKeySecret = value;
            }
        }
        public string Temp_stsToken
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return tempStsToken;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                tempStsToken = value;
            }
        }
        /// <summary>
        /// endpoint, bucketName and region are public properties spelled in lower case, backed by
        /// endpointAddress, bucket and regionName. Any lookup by property name has to use these
        /// exact spellings.
        /// </summary>
        public string endpoint
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return endpointAddress;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                endpointAddress = value;
            }
        }
        public string bucketName
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return bucket;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                bucket = value;
            }
        }
        public string region
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return regionName;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                regionName = value;
            }
        }
        /// <summary>
        /// TempDownUrl is a separate field from FileUrl, and neither is derived from the other
        /// here, so the two can hold different addresses for the same file.
        /// </summary>
        public string TempDownUrl
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return tempDownUrl;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                tempDownUrl = value;
            }
        }
        /// <summary>
        /// Payload of any type; null until a caller sets it.
        /// </summary>
        public object Data
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return data;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                data = value;
            }
        }
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string NewTempDownUrl()
        {
            return default(string);
        }
    }

    #endregion

    #region 资源管理依赖对象

    /// <summary>
    /// One directory node. FileDirectoryParentID holds another node's ID as a plain string, and
    /// nothing here resolves or checks it, so any parent link or tree is built by code that reads
    /// these records.
    /// </summary>
    public class FileDirectory
    {
        /// <summary>
        /// classId is surfaced as FileDirectoryClassID and className as FileDirectoryClassName.
        /// They are the node's own identity and label, matched against other nodes' parentId
        /// values.
        /// </summary>
        private string classId;
        private string className;
        private string parentId;
        /// <summary>
        /// DateTime fields that are never set stay at DateTime.MinValue. Their Kind is whatever the
        /// assigned value carries, since the setter does not convert.
        /// </summary>
        private System.DateTime createTime;
        private System.DateTime updateTime;
        /// <summary>
        /// Sort value that defaults to 0, so nodes that never set it all tie with one another.
        /// </summary>
        private int orderBy;
        private object data;
        public string FileDirectoryClassID
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return classId;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                classId = value;
            }
        }
        public string FileDirectoryClassName
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return className;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                className = value;
            }
        }
        public string FileDirectoryParentID
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return parentId;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                parentId = value;
            }
        }
        public System.DateTime CreateTime
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return createTime;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                createTime = value;
            }
        }
        public System.DateTime UpdateTime
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return updateTime;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                updateTime = value;
            }
        }
        public int OrderBy
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return orderBy;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                orderBy = value;
            }
        }
        public object Data
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return data;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                data = value;
            }
        }
    }
    #endregion
}

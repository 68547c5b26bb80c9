/*
 * Reads and writes a package-style document file: an ASCII header such as
 * "Type:X,Version:1.0,SaveTime:...,Password:..." ends with a 0x0A byte and is followed by a zip
 * built with System.IO.Packaging, and the whole byte run may be DES-encrypted. Open reads the
 * bytes, decides from the leading text whether they are encrypted, checks type, version and
 * password, then unzips: parts under /CustomFile/ fill the shared custom-file dictionary and all
 * others go to OpenComplete handlers. The opened stream is kept as the backing file, which
 * SaveFile rewrites and SaveFileAs may replace. Subclasses supply the type tag, version, part
 * streams and type check.
 */
using System.Security;
using System.IO;
using System.Text;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System;
using System.IO.Packaging;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension.EventArgEx;

namespace RaldaZa.NetExtension.IOExtension
{
    public abstract class CustomFileManager
    {
        public delegate void FileClosedHandler(object sender, EventArgs e);
        public delegate void OpeningProgressHandler(object sender, ProgressTipEventArgs e);
        public delegate void OpenCompleteHandler(object sender, PackageFileOpenedEventArgs e);
        public delegate void OperateErrorHandler(object sender, ExceptionEventArgs e);
        public delegate void VerifingPasswordHandler(object sender, VerifyingPasswordEventArgs e);

        public event FileClosedHandler FileClosed;
        /// <summary>
        /// The only channel through which decompressed non-custom parts reach the caller; Open
        /// closes those streams as soon as handlers return, so a handler must copy any data it
        /// keeps.
        /// </summary>
        public event OpenCompleteHandler OpenComplete;
        public event OpeningProgressHandler OpeningProgress;
        public event OperateErrorHandler OperateError;
        public event VerifingPasswordHandler VerifingPassword;

        /// <summary>
        /// Chooses between DESEncrypt and plain bytes in SaveFile and SaveFileAs; Open overwrites
        /// it with what IsEncryptData detects, so the constructor value matters only until a file
        /// is opened.
        /// </summary>
        private bool _encrypted;//指示文件是否加密，如果加密保存时使用DES加密
        /// <summary>
        /// Keys are relative paths without the "CustomFile/" prefix, e.g. "Picture/test.jpg";
        /// DecompressStream strips that prefix on load and GetCompressedStream adds it back on
        /// save. Stored streams are owned here and disposed by Close.
        /// </summary>
        private readonly Dictionary<string, Stream> dicCustomStream = new Dictionary<string, Stream>();//文件包中除了文件本身以外的其他的数据（本类只提供功能，具体其他文件数据对象的管理需要重写本类相关方法！）
        /// <summary>
        /// Filled by Open from the header and by SetPassword; SetFileHeaderString reads it back
        /// into the header on every save, and an empty store means no Password entry is written.
        /// </summary>
        private readonly SecureString password = new SecureString();//如果文件设置了密码，那么用于文件打开时比较输入的密码，成功后保存文件时也需要保存这个密码，防止用户丢失原始密码
        /// <summary>
        /// Set by SetFileDataAndType after a successful Open or swapped by SaveFileAs with
        /// isReplace; SaveFile truncates and rewrites it in place, so it has to be seekable and
        /// writable.
        /// </summary>
        private Stream _fileStream = null;//操作的对象文件

        public CustomFileManager(bool isEncrypt = true)
        {
            _encrypted = isEncrypt;
        }

        /// <summary>指示文件是否加密
        /// </summary>
        public bool Encrypted { get { return _encrypted; } }


        #region 方法区
        /// <summary>自定义添加你需要加密的文件到文件数据流列表中
        /// </summary>
        /// <param name="relativePath">数据的相对路径，例如：/Picture/test.jpg</param>
        /// <param name="fileData">数据流，即文件数据的对象</param>
        /// <param name="isOverride">遇到相同的名称的时候是否覆盖,false：不覆盖并抛出异常，true：覆盖</param>
        public void AddCustomFile(string relativePath, Stream fileData, bool isOverride = false)
        {
            // Unlike the byte[] overload, this one rejects a null or empty path and refuses to
            // replace an existing entry unless isOverride is true.
            if (string.IsNullOrEmpty(relativePath)) throw new Exception("相对的路径不能为null或者是“”！");

            // Rewinds the source so its whole content is copied wherever the caller left it;
            // fileData must be seekable.
            fileData.Position = 0;
            //检测是否存在名称相同的文件对象
            Stream fileTemp;
            if (dicCustomStream.TryGetValue(relativePath, out fileTemp))
            {
                if (isOverride)
                {
                    // Truncating and refilling keeps the same stored stream object; its position
                    // is left at the end, which does not matter because GetCustomFile rewinds and
                    // MemoryStream.WriteTo in compression ignores position.
                    fileTemp.SetLength(0);
                    fileData.CopyTo(fileTemp);
                }
                else
                {
                    throw new Exception("自定义文件数据列表中已存在名为“" + relativePath + "的数据流对象！");
                }
            }
            else
            {
                var uri = new Uri("/" + relativePath, UriKind.Relative);

                var newFile = new MemoryStream();
                // The data is copied into a new MemoryStream owned by the dictionary, so later
                // changes to or disposal of the caller's stream do not reach it, and Close
                // disposes only this copy.
                fileData.CopyTo(newFile);//自定义的文件重新读取到内存数据流中  
                dicCustomStream.Add(relativePath, newFile);
            }
        }
        /// <summary>自定义添加你需要加密的文件到文件数据流列表中
        /// </summary>
        /// <param name="relativePath">数据的相对路径，例如：/Picture/test.jpg</param>
        /// <param name="fileData">文件数据(byte[])</param>
        public void AddCustomFile(string relativePath, byte[] fileData)
        {
            //检测是否存在名称相同的文件对象
            Stream fileTemp;
            // Always overwrites an existing entry; a null path reaches Dictionary.TryGetValue and
            // throws ArgumentNullException instead of the message used by the other overload.
            if (dicCustomStream.TryGetValue(relativePath, out fileTemp))
            {
                fileTemp.SetLength(0);
                fileTemp.Write(fileData, 0, fileData.Length);
            }
            else
            {
                var uri = new Uri("/" + relativePath, UriKind.Relative);

                fileTemp = new MemoryStream();
                fileTemp.Write(fileData, 0, fileData.Length);
                dicCustomStream.Add(relativePath, fileTemp);
            }
            // Rewinding after the write leaves both new and overwritten entries readable from the
            // start.
            fileTemp.Position = 0;
        }

        /// <summary>关闭文件
        /// </summary>
        public virtual void Close()
        {
            // With no file open this returns before anything else, so the password and the custom
            // files added so far are kept and FileClosed is not raised.
            if (_fileStream == null)
            {
                return;
            }

            //0 清空密码对象
            password.Clear();

            //1 关闭打开的数据文件对象
            if (_fileStream != null)
            {
                _fileStream.Close();
                _fileStream.Dispose();
            }
            _fileStream = null;

            //2 关闭打开的所有的对象
            foreach (var customFile in dicCustomStream)
            {
                // Disposes the stored streams themselves; pairs obtained earlier from
                // GetCustomFileItem point at these objects and become unusable, while copies from
                // GetCustomFile stay valid.
                customFile.Value.Close();
                customFile.Value.Dispose();
            }
            dicCustomStream.Clear();

            // Raised only after the backing stream and all custom files are released.
            if (FileClosed != null)
                FileClosed(this, new EventArgs());
        }

        /// <summary>判断指定的相对路径的自定义添加的对象是否存在
        /// </summary>
        /// <param name="relativePath"></param>
        /// <returns></returns>
        public bool ContainsCustomFile(string relativePath)
        {
            return dicCustomStream.ContainsKey(relativePath);
        }

        /// <summary>获得当前数据文件所有的字节数据
        /// </summary>
        /// <returns></returns>
        public byte[] GetAllFileBytes()
        {
            // Returns the stored container bytes, encrypted when Encrypted is true, not the
            // unzipped content; null when no file is open. The backing stream's position is left
            // at its end.
            if (FileStream == null) return null;

            FileStream.Position = 0;
            var fileByte = new byte[FileStream.Length];
            FileStream.Read(fileByte, 0, fileByte.Length);
            return fileByte;
        }

        /// <summary>根据自定义添加的文件数据的“相对路径“，返回对应的”数据流“对象
        /// </summary>
        /// <param name="relativePath">相对路径,例如：/Picture/test.jpg</param>
        /// <returns></returns>
        public System.IO.Stream GetCustomFile(string relativePath)
        {
            Stream stream = null;
            // An unknown path gives null; a known one gives a fresh MemoryStream at position 0
            // that belongs to the caller, while the stored stream is left at its end.
            if (dicCustomStream.TryGetValue(relativePath, out stream))
            {
                stream.Position = 0;

                var newStream = new MemoryStream();//切记要copy到新的新内存中，这样才不会被类中Dispose这个文件数据之后使用出错
                stream.CopyTo(newStream);

                newStream.Position = 0;
                return newStream;
            }
            else
            {
                return null;
            }

        }

        /// <summary>
        /// 返回文件包中的自定义文件对象的数组（只读）
        /// </summary>
        /// <returns></returns>
        public ReadOnlyCollection<KeyValuePair<string, Stream>> GetCustomFileItem()
        {
            // The collection is a read-only snapshot of the pairs, but its streams are the live
            // stored objects: reading one moves its position and Close disposes it.
            var kvs = dicCustomStream.ToArray();
            return new ReadOnlyCollection<KeyValuePair<string, Stream>>(kvs);
        }

        /// <summary>获得当前正在操作的文件对象
        /// </summary>
        protected Stream FileStream { get { return _fileStream; } }

        /// <summary>
        /// 打开指定的文件数据对象
        /// </summary>
        /// <param name="fileStream">从数据库或者网络等地方读入的二进制文件数据流</param>
        public virtual FileOperateResult Open(Stream fileStream)
        {
            OnOpeningProgress(new ProgressTipEventArgs("正在解析内存文件……"));

            // An empty stream is rejected before any parsing; reading Length here and sizing the
            // buffer from it require a seekable stream.
            if (fileStream.Length == 0) return FileOperateResult.Invalid;

            //读取“从加密中拷贝出来的”文件的所有字节
            var fileBuffers = new byte[fileStream.Length];
            // The buffer is sized from Length but filled from the current position, so the stream
            // is expected at position 0, as it is when opened by Open(string, bool).
            fileStream.Read(fileBuffers, 0, fileBuffers.Length);

            // Data not beginning with the plain text "Type:" + FileType is taken as DES
            // ciphertext; the detected mode is stored so the next save uses the same one.
            _encrypted = IsEncryptData(fileBuffers);

            //解密数据
            var decryptDatas = _encrypted ? FileOperate.DESDecrypt(fileBuffers) : fileBuffers;

            //读取文件头
            int headerEndPosition;
            // A header missing a Type or a Version of two to four parts makes GetFileHeader return
            // null, which gives Invalid.
            CustomFileHeader fileHeader = GetFileHeader(decryptDatas, out headerEndPosition);
            if (fileHeader == null) return FileOperateResult.Invalid;
            // 验证文件类型（文件类别标识）
            if (!IsFileTypeValid(fileHeader.Type)) return FileOperateResult.Invalid;

            // 验证文件版本
            if (fileHeader.Version > this.Version)
            {
                // Files written by a newer version are refused: a header of 2.1 against a Version
                // of 2.0 returns here, while equal or lower versions continue.
                return FileOperateResult.FileVersionHigher;
            }

            // 查看当前file是否有密码属性并验证密码
            if (fileHeader.Password.Length > 0)
            {
                // The current password is captured before the store is loaded with the file's, so
                // a cancelled or failed check can put the previous value back, e.g. the password
                // of the document already open.
                string localPassword = GetPassword();
                password.Clear();
                foreach (var c in fileHeader.Password.ToCharArray())
                {
                    password.AppendChar(c);
                }

                // Subscribers supply the typed password in vp.Password or set vp.Cancel; the event
                // is raised only for files whose header carries a password.
                VerifyingPasswordEventArgs vp = new VerifyingPasswordEventArgs();
                if (VerifingPassword != null)
                    VerifingPassword(this, vp);

                // 验证过程中取消了密码验证（取消了加载文件操作）
                if (vp.Cancel)
                {
                    password.Clear();
                    foreach (var c in localPassword.ToCharArray())
                    {
                        password.AppendChar(c);
                    }
                    return FileOperateResult.VerifyCancel;
                }

                // 密码验证失败（输入的密码和file设置的密码不一致）
                if (vp.Password != fileHeader.Password)
                {
                    // The input differs from the header password under plain case-sensitive string
                    // comparison; the previous password is restored and the file is not adopted.
                    password.Clear();
                    foreach (var c in localPassword.ToCharArray())
                    {
                        password.AppendChar(c);
                    }
                    return FileOperateResult.VerifyFailed;
                }
            }

            //文件密码赋值
            password.Clear();
            // Reached for protected and unprotected files alike, so after a successful check the
            // store mirrors the header; an empty header password leaves it empty and
            // VerifyPassword then accepts any input.
            foreach (var c in fileHeader.Password.ToCharArray())
            {
                password.AppendChar(c);
            }

            //计算额外添加的头标识偏移位置--以下数据为file真正数据起始地址
            headerEndPosition = headerEndPosition + 2;

            //解压并读取zip文件中具体的各个数据文件对象
            Dictionary<string, Stream> fileStreams = new Dictionary<string, Stream>();

            OnOpeningProgress(new ProgressTipEventArgs("正在加载文件数据到内存……"));

            // Wraps the decrypted array from the zip start to its end without copying it.
            using (var memoryZipStream = new MemoryStream(decryptDatas, headerEndPosition, decryptDatas.Length - headerEndPosition))
            {
                // Besides returning the non-custom parts, this adds /CustomFile/ parts to
                // dicCustomStream; the dictionary is not cleared here, so Close should be called
                // before opening another file or a repeated key throws.
                fileStreams = DecompressStream(memoryZipStream);
            }

            // The stream is adopted as the backing file only after all checks pass; earlier
            // returns leave any previously opened stream in place, and a replaced one is disposed.
            SetFileDataAndType(fileStream);

            PackageFileOpenedEventArgs fos = new PackageFileOpenedEventArgs(fileStreams);
            OnOpenComplete(fos);

            foreach (var streamItem in fileStreams)
            {
                streamItem.Value.Close();
            }
            return FileOperateResult.Succeed;
        }


        /// <summary>打开文件数据对象
        /// </summary>
        /// <param name="fileName">文件名称</param>
        /// <param name="isShare">是否支持并发访问</param>
        /// <returns></returns>
        public virtual FileOperateResult Open(string fileName, bool isShare)
        {
            //这种方式打开文件，可以防止其他进程再写这个文件（有进程占用文件时，下面的代码会报错！）
            FileStream stream;
            // FileShare.None keeps other processes from opening the file while the manager holds
            // it; with isShare they may read and write it concurrently.
            if (isShare)
                stream = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite);
            else
                stream = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None);

            // On Succeed the FileStream stays open as the backing file until Close or replacement;
            // for any other result it is closed here.
            var result = Open(stream);
            if (result != FileOperateResult.Succeed)
            {
                stream.Close();
                stream.Dispose();
            }
            return result;
        }

        /// <summary>从文件中移除指定名称自定义数据文件
        /// </summary>
        /// <param name="relativePath"></param>
        /// <returns></returns>
        public bool RemoveCustomFile(string relativePath)
        {
            // Removes the entry without disposing its stream; returns false when the path is not
            // present.
            return dicCustomStream.Remove(relativePath);
        }

        /// <summary>保存当前文件
        /// </summary>
        /// <returns></returns>
        public virtual FileOperateResult SaveFile()
        {
            // Errors, including a null backing stream when no file is open, are reported through
            // OperateError and returned as Error instead of thrown.
            try
            {
                // Rebuilds the whole container from current subclass data and custom files, with
                // FileType in the header and the password held now.
                var dataTable = GetDecryptFileBytes(FileType);

                using (var cipherStream = new MemoryStream())
                {
                    if (Encrypted)
                        FileOperate.DESEncrypt(dataTable, cipherStream);
                    else
                        cipherStream.Write(dataTable, 0, dataTable.Length);

                    cipherStream.Position = 0;
                    // The backing stream is truncated before the new bytes are copied in, so a
                    // shorter result leaves no old bytes behind.
                    FileStream.SetLength(0);
                    cipherStream.CopyTo(FileStream);

                    FileStream.Flush();
                }
                return FileOperateResult.Succeed;
            }
            catch (System.Exception ee)
            {
                OnOperateError(new ExceptionEventArgs(ee.Message, ee.StackTrace));
                return FileOperateResult.Error;
            }
        }

        /// <summary>将当前文件另存为某个文件对象，并可以选择是否同步数据（一旦同步数据，当前文件对象就是另存为的那个对象的引用）
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="isReplace"></param>
        /// <param name="isShare"></param>
        /// <returns></returns>
        public virtual FileOperateResult SaveFileAs(string fileName, bool isReplace, bool isShare, string fileType = null)
        {
            // A given fileType changes only the Type written into the header; the manager's own
            // FileType is unaffected.
            if (string.IsNullOrWhiteSpace(fileType)) fileType = FileType;

            Stream cipherStream = null;
            // With no fileName the output goes to a MemoryStream, which with isReplace becomes the
            // backing file readable through GetAllFileBytes. The target is created before the try,
            // so a failure opening it throws instead of returning Error.
            if (string.IsNullOrWhiteSpace(fileName))//保存到数据库或者网络等地方可使用这种方法
                cipherStream = new MemoryStream();
            else
                if (isShare)
                    cipherStream = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite);
                else
                    cipherStream = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite, FileShare.None);

            try
            {
                //生成标准的数据文件
                var standardFileDatas = GetDecryptFileBytes(fileType);

                // 将数据流转换成文件
                if (Encrypted)
                {
                    FileOperate.DESEncrypt(standardFileDatas, cipherStream);
                }
                else
                {
                    cipherStream.Write(standardFileDatas, 0, standardFileDatas.Length);
                }

                // With isReplace the new stream becomes the backing file and the old one is
                // disposed, so later SaveFile calls write to the new target; otherwise the new
                // target is closed and the backing file is unchanged.
                if (isReplace)
                {
                    if (_fileStream != null)
                    {
                        _fileStream.Close();
                        _fileStream.Dispose();
                    }
                    _fileStream = cipherStream;
                }
                else
                {
                    cipherStream.Close();
                    cipherStream.Dispose();
                }

                return FileOperateResult.Succeed;
            }
            catch (System.Exception ee)
            {
                // On failure the partly written target is closed and, for a named file, deleted;
                // the backing file is left as it was and the error goes to OperateError.
                cipherStream.Close();
                cipherStream.Dispose();

                //保存失敗時刪除文件
                if (!string.IsNullOrEmpty(fileName) && File.Exists(fileName))
                {
                    File.Delete(fileName);
                }

                OnOperateError(new ExceptionEventArgs(ee.Message, ee.StackTrace));
                return FileOperateResult.Error;
            }
        }

        /// <summary>修改密码
        /// </summary>
        /// <param name="oldPassword"></param>
        /// <param name="newPassword"></param>
        /// <returns></returns>
        public bool SetPassword(string oldPassword, string newPassword)
        {
            // When no password is set VerifyPassword returns true, so any oldPassword is accepted.
            if (!VerifyPassword(oldPassword)) return false;

            // These characters are refused because the header is a comma-separated Key:Value list
            // and GetFileHeader reads the password only up to the next comma.
            if (newPassword.Contains(',') || newPassword.Contains(':') || newPassword.Contains(' '))
                throw new Exception("密码字符串不允许包含空格、“,”、“:”！");

            // The new value reaches the file only on the next SaveFile or SaveFileAs; an empty
            // newPassword removes protection.
            password.Clear();
            foreach (var c in newPassword.ToCharArray())
            {
                password.AppendChar(c);
            }

            return true;
        }

        /// <summary>验证密码是否正确
        /// </summary>
        /// <param name="inputPassword"></param>
        /// <returns></returns>
        public bool VerifyPassword(string inputPassword)
        {
            // 当前文件未设置密码  则验证通过
            if (password.Length == 0) return true;
            else return GetPassword() == inputPassword;
        }
        #endregion


        #region virtual方法区
        /// <summary>文件类型标识
        /// </summary>
        public abstract string FileType { get; }

        /// <summary>文件版本
        /// </summary>
        public abstract Version Version { get; }

        /// <summary>获得需要保存到文件包中的各个数据文件
        /// </summary>
        protected abstract Dictionary<string, Stream> GetSubfilesStream();

        /// <summary>验证文件类型标识是否有效
        /// </summary>
        protected abstract bool IsFileTypeValid(string fileType);

        #endregion


        #region 封装方法
        /// <summary>
        /// Each part is copied into its own MemoryStream before the package is disposed, so the
        /// results outlive compressedFile. URIs are unescaped first: "/CustomFile/Picture/a.jpg"
        /// becomes custom key "Picture/a.jpg" (Substring(12) drops the 12-character prefix), and
        /// "/Main/data.xml" becomes "Main/data.xml" in the returned dictionary.
        /// </summary>
        protected virtual Dictionary<string, Stream> DecompressStream(Stream compressedFile)
        {
            Dictionary<string, Stream> totalItems = new Dictionary<string, Stream>();

            using (Package package = Package.Open(compressedFile))
            {
                foreach (PackagePart part in package.GetParts())
                {
                    string fileUri = Uri.UnescapeDataString(part.Uri.ToString());
                    Stream partStream = part.GetStream();

                    var stream = new MemoryStream();
                    partStream.CopyTo(stream);
                    stream.Position = 0;

                    if (fileUri.StartsWith("/CustomFile/"))
                    {
                        // Dictionary.Add throws if a custom file with the same key is already
                        // held, for example from an earlier Open not followed by Close.
                        dicCustomStream.Add(fileUri.Substring(12), stream);
                    }
                    else
                    {
                        fileUri = fileUri.Substring(1, fileUri.Length - 1);
                        totalItems.Add(fileUri, stream);
                    }
                }
            }
            return totalItems;
        }
        /// <summary>
        /// Merges the subclass entries with every custom file under "CustomFile/" + key, matching
        /// the prefix DecompressStream strips on load. The returned stream is left at its end, so
        /// callers rewind it; with no entries at all CompressFileToZip throws.
        /// </summary>
        protected virtual Stream GetCompressedStream()
        {
            var memoryZipStream = new MemoryStream();
            //1 准备需要压缩的数据
            var fileDatas = GetSubfilesStream();
            //添加自定义的文件数据到FileDataList集合中，然后开始压缩
            foreach (var itemStream in dicCustomStream)
            {
                // The dictionary from GetSubfilesStream is extended here and its own streams are
                // closed below, so a subclass handing back a shared dictionary or streams it still
                // needs sees them changed; a subclass key equal to a prefixed custom key makes Add
                // throw.
                fileDatas.Add("CustomFile/" + itemStream.Key, itemStream.Value);
            }
            //2 压缩文件数据  耗时！！！
            FileOperate.CompressFileToZip(fileDatas, memoryZipStream);

            // 释放掉资源文件流
            foreach (var item in fileDatas)
            {
                // Only subclass streams are closed; custom entries are skipped because
                // dicCustomStream still owns them and reuses them on later saves.
                if (item.Key.StartsWith("CustomFile/"))
                {

                }
                else
                    item.Value.Close();
            }

            return memoryZipStream;
        }

        protected virtual CustomFileHeader GetFileHeader(byte[] fileBuffers, out int headerEndPosition)
        {
            // A null or empty header string means no readable header, so the data is treated as
            // invalid.
            string fileHeaderString = CustomFileMethod.ReadFileHeader(fileBuffers, out headerEndPosition);
            if (string.IsNullOrEmpty(fileHeaderString))
            {
                return null;
            }

            string fileType;
            // Type is the text after "Type:" up to the next comma:
            // "Type:Doc,Version:1.2,SaveTime:..." gives "Doc".
            var match = Regex.Match(fileHeaderString, @"Type:(?<A>[^,]+)");
            if (match.Success) fileType = match.Groups["A"].Value;
            else return null;

            // 文件版本
            Version fileVersion;
            var matchV = Regex.Match(fileHeaderString, @"Version:(?<A>\d+(\.\d+){1,3})");
            if (matchV.Success) fileVersion = new Version(matchV.Groups["A"].Value);
            else return null;

            // 文件密码
            var matchD = Regex.Match(fileHeaderString, @"Password:(?<A>[^,]*)");
            // Password is optional and may be empty; when the group does not match its Value is an
            // empty string, which Open treats as no password.
            return new CustomFileHeader(matchD.Groups["A"].Value, fileType, fileVersion);
        }

        protected void OnOpenComplete(PackageFileOpenedEventArgs e)
        {
            if (OpenComplete != null)
                OpenComplete(this, e);
        }

        protected void OnOpeningProgress(ProgressTipEventArgs e)
        {
            if (OpeningProgress != null)
                OpeningProgress(this, e);
        }

        protected void OnOperateError(ExceptionEventArgs e)
        {
            if (OperateError != null)
                OperateError(this, e);
        }

        /// <summary>
        /// Rejects null and disposes any previously held stream before storing the new one, so only
        /// one backing stream is open at a time.
        /// </summary>
        protected void SetFileDataAndType(Stream fileStream)
        {
            if (fileStream == null) throw new Exception("方法参数“fileStream”不能为null！");

            if (_fileStream != null)
            {
                _fileStream.Close();
                _fileStream.Dispose();
            }
            _fileStream = fileStream;
        }

        /// <summary>
        /// Builds e.g. "Type:Doc,Version:1.0,SaveTime:&lt;local time&gt;" with Version and
        /// DateTime.Now formatted by their ToString, appending ",Password:..." last only when a
        /// password is set; GetFileHeader parses these same keys back.
        /// </summary>
        protected virtual string SetFileHeaderString(string fileType)
        {
            // 创建头字符串--设置密码之后一定要通过SetPassword这个方法修改密码后才生效保存
            string fileHeaderString = string.Concat("Type:", fileType, ",Version:", this.Version, ",SaveTime:", DateTime.Now);
            // 向头字符串中添加密码属性
            if (password.Length > 0)
            {
                // The password is copied out of the SecureString through a BSTR that is zeroed and
                // freed straight after use.
                IntPtr pointer = System.Runtime.InteropServices.Marshal.SecureStringToBSTR(password);
                fileHeaderString = string.Concat(fileHeaderString, ",Password:", System.Runtime.InteropServices.Marshal.PtrToStringBSTR(pointer));
                System.Runtime.InteropServices.Marshal.ZeroFreeBSTR(pointer);
            }


            return fileHeaderString;
        }
        #endregion


        #region 私有
        /// <summary>将当前存储数据文件的内存数据流压缩到zip内存中（可根据算法修改）；再写入头文件信息到内存数据流
        /// 返回：前面是headerInfo+zipData的混合数据，后面是没有加密的zip数据
        /// </summary>
        private byte[] GetDecryptFileBytes(string fileType)
        {
            //2 压缩文件数据  耗时！！！
            Stream memoryZipStream = GetCompressedStream();

            //3 把压缩后的数据转换为byte[],
            var zipFileByte = new byte[memoryZipStream.Length];
            // GetCompressedStream leaves the stream at its end, so it is rewound before reading.
            memoryZipStream.Position = 0;
            memoryZipStream.Read(zipFileByte, 0, zipFileByte.Length);

            //4 写文件头到原始数据(保存文件信息)
            // 返回写好头文件信息的数据字符串
            string fileHeaderString = SetFileHeaderString(fileType);
            // Encoding.ASCII turns any non-ASCII character in the type or password into '?'.
            var fileHeaderBuffer = Encoding.ASCII.GetBytes(fileHeaderString);

            // Layout is header bytes, one 0x0A, then the zip: a 40-byte header and a 1,000-byte
            // zip give 1,041 bytes with the zip starting at index 41.
            var fileBytes = new byte[fileHeaderBuffer.Length + zipFileByte.Length + 1];
            fileHeaderBuffer.CopyTo(fileBytes, 0);
            fileBytes[fileHeaderBuffer.Length] = 0X0a;//结尾标识
            zipFileByte.CopyTo(fileBytes, fileHeaderBuffer.Length + 1);


            return fileBytes;
        }

        /// <summary>获得文档密码
        /// </summary>
        /// <returns></returns>
        private string GetPassword()
        {
            // Returns "" rather than null when no password is set, so Open can restore an empty
            // store and VerifyPassword can compare directly.
            if (password.Length == 0) return "";
            IntPtr pointer = System.Runtime.InteropServices.Marshal.SecureStringToBSTR(password);
            string localPassword = System.Runtime.InteropServices.Marshal.PtrToStringBSTR(pointer).ToString();
            System.Runtime.InteropServices.Marshal.ZeroFreeBSTR(pointer);
            return localPassword;
        }

        /// <summary>
        /// Input must hold at least 100 bytes, all of which are decoded as UTF-8; any start other
        /// than "Type:" + FileType, including another type tag, counts as encrypted.
        /// </summary>
        private bool IsEncryptData(byte[] bytDatas)
        {
            var firstBytes = new byte[100];
            for (int i = 0; i < 100; i++)
            {
                firstBytes[i] = bytDatas[i];
            }

            var str = Encoding.UTF8.GetString(firstBytes);

            return !str.StartsWith("Type:" + FileType);
        }
        #endregion
    }
}

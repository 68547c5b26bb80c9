/*
 * Static helpers for the file layer: lowercase-hex MD5 and SHA-1 digests, choosing a numbered free
 * file name, Bitmap/JPEG conversion and grayscale, DES encryption with a built-in key and IV, zip
 * packaging with System.IO.Packaging, and checks for exclusive file access and zip signatures.
 * CustomFileManager calls DESEncrypt, DESDecrypt and the stream overload of CompressFileToZip to
 * build its container. The file-name overloads of CompressFileToZip call GetNextFileName when
 * overwriting is not allowed, and both IsZipFile overloads compare the first ten bytes, written as
 * hex, with ZipFileHeader and ZipFileHeader2.
 */
using System.IO.Packaging;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Drawing;
using System.IO;
using System.Text;
using System;
using System.Text.RegularExpressions;
namespace RaldaZa.NetExtension.IOExtension
{
    /// <summary>用于执行一些文件存盘或者加载方面的代码（包括：文件加密、压缩、文件读取、文件保存）
    /// </summary>
    public static class FileOperate
    {
        // DES加密密钥和向量
        private static byte[] RgbKey = { 0x11, 0x22, 0x33, 0x44, 0x55, 0x66, 0x77, 0x88 };//加密密钥，采取八位加密--分为8个16进制区
        /// <summary>
        /// Every DES method here uses this IV; only the key can be replaced per call through the
        /// optional string argument.
        /// </summary>
        private static readonly byte[] RgbIV = { 0x88, 0x77, 0x66, 0x55, 0x44, 0x33, 0x22, 0x11 };//采取八位加密--分为8个16进制区

        /// <summary>
        /// Both IsZipFile overloads compare these 20-character lowercase strings with the first ten
        /// bytes rendered two hex digits each.
        /// </summary>
        public const string ZipFileHeader = "504b0304140002000800";
        public const string ZipFileHeader2 = "504b0304140000000800";

        /// <summary>计算MD5码
        /// </summary>
        /// <param name="sourceBuffer">需要加密（计算返回值）的字符</param>
        public static string ComputeMD5(byte[] sourceBuffer)
        {
            // A 16-byte digest rendered with "x2" gives 32 lowercase hex characters; the provider
            // is disposed by the using block.
            using (MD5CryptoServiceProvider Md5Provider = new MD5CryptoServiceProvider())
            {
                // 创建哈希控制MD5加密方式（微软定义的标准加密计算方式）
                var hashDatas = Md5Provider.ComputeHash(sourceBuffer);
                var sb = new StringBuilder();
                foreach (var codeByte in hashDatas)
                {
                    sb.Append(codeByte.ToString("x2"));
                }
                return sb.ToString();
            }
        }


        /// <summary>计算文件的SHA1值
        /// </summary>
        /// <param name="sourceBuffer"></param>
        /// <returns></returns>
        public static string ComputeSHA1(byte[] sourceBuffer)
        {
            using (var sha1 = SHA1.Create())
            {
                var hashData = sha1.ComputeHash(sourceBuffer);

                //SHA1返回值为160位，需要40位16进制字符保存
                var sb = new StringBuilder();
                for (int i = 0; i < hashData.Length; i++)
                {
                    sb.Append(hashData[i].ToString("x2"));
                }
                var str = sb.ToString();
                sha1.Clear();
                return str;
            }
        }

        /// <summary>获得文件的MD5值
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns></returns>
        public static string GetFileMD5(string filePath)
        {
            // A missing file yields an empty string rather than an exception; otherwise the whole
            // file is read into memory before hashing.
            if (!File.Exists(filePath)) return "";

            var fileBytes = File.ReadAllBytes(filePath);
            return ComputeMD5(fileBytes);
        }

        /// <summary> 根据指定的文件路径，返回一个命名并非重复的文件名（同名时“文件名（1）.  文件名（2）” ）
        /// </summary>
        /// <param name="fileName">需要检擦的文件名</param>
        /// <returns></returns>
        public static string GetNextFileName(string fileName)
        {
            // A name that is not taken is returned unchanged; only a taken name gets a "(n)"
            // suffix.
            if (!File.Exists(fileName))
            {
                return fileName;
            }
            else
            {
                int iNameIndex = 1;
                // 循环检测，将会得到一个新的名称
                // 根据指定的文件名（fileName）返回序号增大的、不重复的文件名（A文件名（1） B文件名（2））
                string pathName = Path.GetDirectoryName(fileName);
                string extension = Path.GetExtension(fileName);
                // Removes every "(n)" or full-width "（n）" group so numbering restarts from the
                // base: "report(2).txt" is reduced to "report". The loop then tries (1), (2), …
                // and returns the first free one, e.g. with report(1).txt and report(2).txt
                // present it returns report(3).txt.
                string nameR = Regex.Replace(Path.GetFileNameWithoutExtension(fileName), @"[\(（]\d+[\)）]", "");
                while (File.Exists(pathName + "\\" + nameR + "(" + iNameIndex + ")" + extension))
                {
                    iNameIndex++;
                }

                return pathName + "\\" + nameR + "(" + iNameIndex + ")" + extension;
            }

        }

        #region 图片处理方面
        /// <summary>将Image类型的图片转换为整型的数组（转换后的内存数据流就是存放到数据库中可以保存到数据库的数据：非资源类型的数据）
        /// </summary>
        /// <param name="bitmap">Image类型的图像数据</param>
        /// <returns></returns>
        public static byte[] ConvertBitmapToByte(Bitmap bitmap)
        {
            using (MemoryStream m = new MemoryStream())
            {
                // Output is always JPEG, so the image is re-encoded lossily and any transparency
                // is dropped.
                using (var bitmapCopy = new Bitmap(bitmap))//相当于创建一个没有释放文件数据链接的bitmap副本
                {
                    //以JPEG格式保存图片(保存到内存数据流)
                    bitmapCopy.Save(m, System.Drawing.Imaging.ImageFormat.Jpeg);
                    m.Position = 0;
                    return m.ToArray();
                }
            }
        }

        /// <summary>将整型的数组转换为Bitmap类型的图片
        /// </summary>
        /// <param name="buffer">图像数据</param>
        /// <returns></returns>
        public static Bitmap ConvertByteToBitmap(byte[] buffer)
        {
            using (MemoryStream m = new MemoryStream(buffer))
            using (var bitmap = new Bitmap(m))
            {
                // A Bitmap loaded from a stream needs that stream for its lifetime; returning a
                // copy lets the MemoryStream and the temporary bitmap be disposed here, and the
                // caller disposes the result.
                return new Bitmap(bitmap);//创建一个不依赖内存数据流的bitmap副本
            }
        }

        /// <summary>将bitmap图片转换为灰度图片（被修改的bitmap对象是没有dispose掉的资源文件，需要使用者自己释放掉这个资源空间）
        /// </summary>
        /// <param name="bitmapObj"></param>
        public static void ConvertToGrayScaleImage(System.Drawing.Bitmap bitmapObj)
        {
            int rows = bitmapObj.Height;
            int cols = bitmapObj.Width;
            for (int i = 0; i <= cols - 1; i++)
            {
                for (int j = 0; j <= rows - 1; j++)
                {
                    System.Drawing.Color pixel = bitmapObj.GetPixel(i, j);
                    // Weights 0.3, 0.59 and 0.11 add up to 1, so G stays within 0–255: a pixel
                    // (100, 200, 0) gives 30 + 118 + 0 = 148. Convert.ToInt32 rounds halves to the
                    // even integer.
                    int G = Convert.ToInt32(pixel.R * 0.3 + pixel.G * 0.59 + pixel.B * 0.11);
                    // FromArgb with three values sets alpha to 255, so transparent pixels become
                    // opaque.
                    System.Drawing.Color newColor = System.Drawing.Color.FromArgb(G, G, G);
                    bitmapObj.SetPixel(i, j, newColor);
                }
            }
        }
        #endregion


        /// <summary>ＤＥＳ加密
        /// </summary>
        /// <param name="encryptBytes">需要加密的字节数组</param>
        /// <param name="encryptKey">密钥，与RgbKey相同的话可以写为：null</param>
        /// <returns></returns>
        public static byte[] DESEncrypt(byte[] encryptBytes, string encryptKey = null)
        {
            // A string key is UTF-8 encoded and must come to exactly 8 bytes, the DES key size, or
            // CreateEncryptor throws.
            var myKey = encryptKey == null ? RgbKey : Encoding.UTF8.GetBytes(encryptKey);
            byte[] ret = null;
            using (MemoryStream mStream = new MemoryStream())
            {
                DESCryptoServiceProvider providor = new DESCryptoServiceProvider();
                // The provider's default CBC mode with PKCS7 padding applies, so output length is
                // the input rounded up to the next multiple of 8: 41 bytes give 48, and 48 give
                // 56.
                CryptoStream cStream = new CryptoStream(mStream, providor.CreateEncryptor(myKey, RgbIV), CryptoStreamMode.Write);

                //这行开始加密数据
                cStream.Write(encryptBytes, 0, encryptBytes.Length);
                // FlushFinalBlock writes the last padded block; ToArray below still works after
                // closing the CryptoStream has closed the MemoryStream.
                cStream.FlushFinalBlock();
                cStream.Close();
                ret = mStream.ToArray();

                return ret;
            }
        }

        /// <summary>ＤＥＳ加密
        /// </summary>
        /// <param name="encryptBytes">需要加密的字节数组</param>
        /// <param name="cipherStream">为密文数据写入的内存块</param>
        /// <param name="encryptKey">密钥，与RgbKey相同的话可以写为：null</param>
        /// <returns></returns>
        public static void DESEncrypt(byte[] encryptBytes, Stream cipherStream, string encryptKey = null)
        {
            // Ciphertext is written at cipherStream's current position.
            var myKey = encryptKey == null ? RgbKey : Encoding.UTF8.GetBytes(encryptKey);
            DESCryptoServiceProvider providor = new DESCryptoServiceProvider();
            CryptoStream cStream = new CryptoStream(cipherStream, providor.CreateEncryptor(myKey, RgbIV), CryptoStreamMode.Write);

            //这行开始加密数据
            cStream.Write(encryptBytes, 0, encryptBytes.Length);
            // The CryptoStream is not closed, which leaves cipherStream open so SaveFile can
            // rewind and copy it and SaveFileAs can keep it as the backing file.
            cStream.FlushFinalBlock();

            providor.Dispose();
        }

        /// <summary>DES解密
        /// </summary>
        /// <param name="decryptBytes">需要解密的字节数组</param>
        /// <param name="decryptKey">密钥，与RgbKey相同的话可以写为：null</param>
        /// <returns></returns>
        public static byte[] DESDecrypt(byte[] decryptBytes, string decryptKey = null)
        {
            // A null key falls back to the built-in key, the same default both encrypt overloads
            // use.
            byte[] myKey = null;
            if (decryptKey == null)
                myKey = RgbKey;
            else
                myKey = Encoding.UTF8.GetBytes(decryptKey);

            byte[] ret = null;
            using (MemoryStream mStream = new MemoryStream())
            {
                var providor = new DESCryptoServiceProvider();
                CryptoStream cStream = new CryptoStream(mStream, providor.CreateDecryptor(myKey, RgbIV), CryptoStreamMode.Write);

                //这行开始解密数据
                cStream.Write(decryptBytes, 0, decryptBytes.Length);
                // Key and IV must match those used for encryption; a wrong key or data that is not
                // ciphertext usually fails here with a CryptographicException for bad padding.
                cStream.FlushFinalBlock();
                cStream.Close();

                ret = mStream.ToArray();
            }
            return ret;
        }


        #region zip压缩解压
        /// <summary>压缩文件或文件夹的方法--支持中文
        /// </summary>
        /// <param name="dicFileStreams">需要压缩的内存文件数据，key值是相对路径名</param>
        /// <param name="zipStream">压缩后的内存文件数据</param>
        public static void CompressFileToZip(Dictionary<string, Stream> dicFileStreams,Stream zipStream)
        {
            // A null or empty dictionary throws before anything is written to zipStream.
            if (dicFileStreams == null || dicFileStreams.Count == 0)
            {
                throw new Exception("函数参数“dicFileStreams”不能为null，或者其Count属性值为0！");
            }

            // The package is finished when the using block disposes it; CustomFileManager then
            // rewinds and reads zipStream.
            using (Package package = Package.Open(zipStream, System.IO.FileMode.Create))
            {
                foreach (var file in dicFileStreams)
                {
                    // Each key becomes the part URI "/" + key; CreatePartUri escapes characters
                    // such as Chinese, which DecompressStream and DecompressZipFile undo with
                    // Uri.UnescapeDataString. Two keys mapping to the same part make CreatePart
                    // throw.
                    var partUri = PackUriHelper.CreatePartUri(new Uri("/" + file.Key, UriKind.Relative));
                    // Parts get an empty content type and maximum compression.
                    PackagePart packagePart = package.CreatePart(partUri, "", CompressionOption.Maximum);
                    // 如果是内存文件，那么调用WriteTo直接写入内存到内存，可以不用持续的异步读，可以极大的提高运行速度
                    if (file.Value is MemoryStream)
                    {
                        ((MemoryStream)file.Value).WriteTo(packagePart.GetStream());

                    }
                    else
                    {
                        // MemoryStream.WriteTo writes the whole buffer whatever its Position,
                        // while other streams are copied only from their current position onward.
                        file.Value.CopyTo(packagePart.GetStream());
                    }
                }
            }
        }
        /// <summary>压缩文件或文件夹的方法--支持中文
        /// </summary>
        /// <param name="dicFileStreams">需要压缩的内存文件数据，key值是相对路径名</param>
        /// <param name="zipFileName">压缩后的文件全路径</param>
        public static void CompressFileToZip(Dictionary<string, Stream> dicFileStreams, string zipFileName, bool isOverride = false)
        {
            if (dicFileStreams == null || dicFileStreams.Count == 0)
            {
                throw new Exception("函数参数“dicFileStreams”不能为null，或者其Count属性值为0！");
            }

            // Without isOverride an existing target gets a free "(n)" name from GetNextFileName;
            // with it FileMode.Create replaces the file.
            if (!isOverride)
            {
                zipFileName = GetNextFileName(zipFileName);
            }

            using (Package package = Package.Open(zipFileName, System.IO.FileMode.Create)) //CreateNew用于创建一个压缩包，该包不存在，存在则异常
            {
                foreach (var file in dicFileStreams)
                {
                    var partUri = PackUriHelper.CreatePartUri(new Uri("/" + file.Key, UriKind.Relative));
                    PackagePart packagePart = package.CreatePart(partUri, "", CompressionOption.Maximum);
                    if (file.Value is MemoryStream)
                    {
                        ((MemoryStream)file.Value).WriteTo(packagePart.GetStream());
                    }
                    else
                    {
                        file.Value.CopyTo(packagePart.GetStream());
                    }
                }
            }
        }
        /// <summary>压缩文件或文件夹的方法--支持中文
        /// </summary>
        /// <param name="filePaths">需要压缩的目录或文件路径</param>
        /// <param name="zipFileName">压缩后的文件全路径</param>
        public static void CompressFileToZip(string[] filePaths, string zipFileName, bool isOverride = false)
        {
            if (filePaths == null || filePaths.Length == 0)
            {
                throw new Exception("函数参数“filePaths”不能为null，或者其“Length”属性值为0！");
            }

            if (!isOverride)
            {
                zipFileName = GetNextFileName(zipFileName);
            }

            using (Package package = Package.Open(zipFileName, System.IO.FileMode.Create, FileAccess.Write)) //CreateNew用于创建一个压缩包，该包不存在，存在则异常
            {

                foreach (var path in filePaths)
                {
                    // Paths that are not existing files, directories included, are skipped without
                    // error.
                    if (!File.Exists(path))
                    {
                        continue;
                    }
                    // Only the file name becomes the part name, so two paths with the same name in
                    // different folders map to one part and CreatePart throws on the second.
                    Uri partUri = PackUriHelper.CreatePartUri(new Uri("/" + Path.GetFileName(path), UriKind.Relative));
                    PackagePart packagePart = package.CreatePart(partUri, "", CompressionOption.Maximum);
                    using (FileStream fileStream = new FileStream(path, System.IO.FileMode.Open, FileAccess.Read))
                    {
                        fileStream.CopyTo(packagePart.GetStream());
                    }
                }
            }
        }

        /// <summary>解压zip文件到指定的目录
        /// </summary>
        /// <param name="zipFileName">zip文件名</param>
        /// <param name="decompressFolder">解压后的目录</param>
        /// <param name="isOverride">是否覆盖同名文件</param>
        public static void DecompressZipFile(string zipFileName, string decompressFolder, bool isOverride = false)
        {
            // Opens the zip read-only and hands it to the stream overload; the file is closed when
            // extraction ends or throws.
            using (var fileStream = new FileStream(zipFileName, FileMode.Open, FileAccess.Read))
            {
                DecompressZipFile(fileStream, decompressFolder, isOverride);
            }
        }

        /// <summary>将压缩流中的数据读取到文件中
        /// </summary>
        /// <param name="fileStream">zip压缩数据流</param>
        /// <param name="decompressFolder">解压路径</param>
        /// <param name="isOverride">是否覆盖已存在的文件</param>
        public static void DecompressZipFile(Stream fileStream, string decompressFolder, bool isOverride = false)
        {
            //1 创建目录文件夹
            var filesDirectory = new DirectoryInfo(decompressFolder);
            if (!filesDirectory.Exists)
            {
                filesDirectory.Create();
            }

            //2 将流中的文件数据写入文件夹--解压数据
            using (Package package = Package.Open(fileStream))
            {
                PackagePartCollection packageParts = package.GetParts();//获取压缩包中所有文件
                foreach (PackagePart packagePart in packageParts) //遍历压缩包中的文件并解压
                {
                    string strUri = Uri.UnescapeDataString(packagePart.Uri.ToString());//返回压缩包的文件路径：/123.txt

                    // The unescaped part URI starts with "/", so "out" and "/docs/a.txt" give
                    // "out/docs/a.txt", which the file APIs accept; an existing file is skipped
                    // unless isOverride is true.
                    if (!isOverride && File.Exists(decompressFolder + strUri)) //不覆盖同名文件
                    {
                        continue;
                    }

                    string fileName = decompressFolder + strUri;
                    string directoryPath = Path.GetDirectoryName(fileName);
                    //创建文件夹
                    if (!Directory.Exists(directoryPath))
                    {
                        Directory.CreateDirectory(directoryPath);
                    }

                    //创建同名文件并赋值文件内容
                    using (FileStream writeStream = new FileStream(fileName, System.IO.FileMode.Create))//在相应路径下创建一个文件并打开
                    {
                        // FileMode.Create truncates an existing file when isOverride let it
                        // through.
                        packagePart.GetStream().CopyTo(writeStream);//向文件写内容  
                    }
                }
            }
        }
        #endregion


        /// <summary>判断文件是否已经被占用
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns></returns>
        public static bool IsFileOccupied(string filePath)
        {
            // A missing file counts as not occupied.
            if (!File.Exists(filePath)) return false;

            FileStream fileStream = null;
            try
            {
                // An exclusive read/write open succeeds only if no other handle blocks it; any
                // failure, lack of permission included, is reported as occupied, and a successful
                // handle is released in finally.
                fileStream = new FileStream(filePath, System.IO.FileMode.Open, FileAccess.ReadWrite, FileShare.None);
                return false;
            }
            catch (System.Exception)
            {
                return true;
            }
            finally
            {
                if (fileStream != null)
                {
                    fileStream.Close();
                    fileStream.Dispose();
                }
            }
        }

        /// <summary>判断文件是否为zip压缩包的文件格式
        /// </summary>
        /// <param name="fileBytes"></param>
        /// <returns></returns>
        public static bool IsZipFile(ref byte[] fileBytes)
        {
            string firstStr = null;
            // Needs at least 10 bytes; each is appended as two lowercase hex digits, giving a
            // 20-character string to compare.
            for (int i = 0; i <= 9; i++)
            {
                firstStr += fileBytes[i].ToString("x2");
            }
            return firstStr == FileOperate.ZipFileHeader || firstStr == FileOperate.ZipFileHeader2;
        }

        /// <summary>判断文件是否为zip压缩包的文件格式
        /// </summary>
        /// <param name="fileStream"></param>
        /// <returns></returns>
        public static bool IsZipFile(Stream fileStream)
        {
            // The caller's position is saved and restored, so the check does not disturb reading;
            // the stream must be seekable, and if fewer than 10 bytes are read the rest stay zero.
            var oldPosition = fileStream.Position;

            fileStream.Position = 0;
            var bytes = new byte[10];
            fileStream.Read(bytes, 0, 10);
            fileStream.Position = oldPosition;

            string firstStr = null;
            foreach (var byte1 in bytes)
            {
                firstStr += byte1.ToString("x2");
            }
            return firstStr == FileOperate.ZipFileHeader || firstStr == FileOperate.ZipFileHeader2;
        }
    }
}

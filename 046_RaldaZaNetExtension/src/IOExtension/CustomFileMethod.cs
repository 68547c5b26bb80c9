using System.Text;

namespace RaldaZa.NetExtension.IOExtension
{
    /// <summary>
    /// 自定义文件的辅助方法
    /// </summary>
    public static class CustomFileMethod
    {
        /// <summary>
        /// 读取文件头字符串：文件数据以ASCII的文件头开始，以0x0a结束，其后为压缩数据
        /// </summary>
        /// <param name="fileBuffers">文件数据（已解密）</param>
        /// <param name="headerEndPosition">文件头最后一个字节的位置</param>
        /// <returns>文件头字符串，没有文件头时返回null</returns>
        public static string ReadFileHeader(byte[] fileBuffers, out int headerEndPosition)
        {
            headerEndPosition = -1;
            if (fileBuffers == null)
                return null;

            int endMark = System.Array.IndexOf(fileBuffers, (byte)0x0a);
            if (endMark <= 0)
                return null;

            headerEndPosition = endMark - 1;
            return Encoding.ASCII.GetString(fileBuffers, 0, endMark);
        }
    }
}

using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;

namespace HttpHelpers.ICommon
{
    /// <summary>
    /// The SHA1 names the uploads give their files: the hash as lower-case hex, of the bytes, or of
    /// the text (UTF-8) when a string is given.
    /// </summary>
    internal static class Utils
    {
        public static string SHA1(byte[] data)
        {
            using (var sha1 = System.Security.Cryptography.SHA1.Create())
            {
                var sb = new StringBuilder();
                foreach (var b in sha1.ComputeHash(data)) sb.Append(b.ToString("x2"));
                return sb.ToString();
            }
        }

        public static string SHA1(string text)
        {
            return SHA1(Encoding.UTF8.GetBytes(text));
        }
    }

    /// <summary>Where this library is loaded from; downloads keep their cache folder beside it.</summary>
    internal static class FilesLoad
    {
        public static string AssemblyDirectory
        {
            get { return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location); }
        }
    }
}

/*
 * Reads the registry through the full-path overload of Registry.GetValue to locate, and test for,
 * a COM in-process server entry under a fixed class id.
 */
using Microsoft.Win32;

namespace RaldaZa.NetExtension
{
    /// <summary>
    /// 注册表操作
    /// </summary>
    public static class RegEdit
    {
        private static readonly string mxOcxName = @"HKEY_LOCAL_MACHINE\SOFTWARE\Classes\CLSID\{0F3FC34E-BC89-4FD1-8084-3801730156F0}\InprocServer32";

        /// <summary>
        /// 获取 MapX 的地址
        /// </summary>
        /// <returns></returns>
        public static string GetMxOcxFilePath()
        {
            // An empty value name reads the key's default value. A missing key gives null, while a
            // key without a default value gives the "" passed as fallback, so both cases end as
            // "".
            object regPath = Microsoft.Win32.Registry.GetValue(mxOcxName, "", "");
            if (regPath == null)
            {
                return "";
            }

            return regPath.ToString();
        }

        /// <summary>
        /// 注册表是否存在项
        /// </summary>
        /// <param name="regName"></param>
        /// <returns></returns>
        public static bool IsExist(string regName)
        {
            // regName must begin with a root hive name such as HKEY_LOCAL_MACHINE, or GetValue
            // throws. The result is true only when the key exists and has a default value.
            object regValue = Microsoft.Win32.Registry.GetValue(regName, "", null);

            return regValue != null;
        }

        /// <summary>
        /// 判断 MapX 是否安装了
        /// </summary>
        /// <returns></returns>
        public static bool IsMxOcxExist()
        {
            return IsExist(mxOcxName);
        }


    }


}

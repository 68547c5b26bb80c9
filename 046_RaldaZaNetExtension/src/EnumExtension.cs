/*
 * Generic helpers that list every named value of an enum type and turn a name back into its value.
 */
using System;

namespace RaldaZa.NetExtension
{
    /// <summary>
    /// 枚举扩展
    /// </summary>
    public static class EnumExtension
    {
        /// <summary>
        /// 获取枚举值
        /// </summary>
        /// <typeparam name="TEnum"></typeparam>
        /// <returns></returns>
        public static TEnum[] GetEnums<TEnum>() where TEnum : struct
        {
            // Enum.GetNames throws if TEnum is a struct but not an enum, and names that share one
            // value each yield their own element in the result.
            string[] names = Enum.GetNames(typeof(TEnum));
            TEnum[] result = new TEnum[names.Length];

            for (int i = 0; i < names.Length; i++)
            {
                Enum.TryParse<TEnum>(names[i], out result[i]);
            }

            return result;
        }

        /// <summary>
        /// 将名称转换为枚举值
        /// </summary>
        /// <typeparam name="TEnum"></typeparam>
        /// <param name="name"></param>
        /// <returns></returns>
        public static TEnum Parse<TEnum>(this string name) where TEnum : struct
        {
            // Enum.Parse is case-sensitive here, throws on an unknown name, and also accepts
            // numeric text.
            return (TEnum)Enum.Parse(typeof(TEnum), name);
        }
    }


}

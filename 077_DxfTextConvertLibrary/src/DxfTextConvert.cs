using System;
using System.Text;
using System.Globalization;

namespace DxfTextConvertLibrary
{
    /// <summary>
    /// Markers take the form \U+XXXX, four hex digits giving a UTF-16 code, or \M+nXXYY, a
    /// code-page digit n followed by two hex bytes. Everything outside the markers is copied
    /// through unchanged.
    /// </summary>
    public class DxfTextConvert
    {
        /// <summary>
        /// Tries to convert a string that represents a number to a valid Int32. Doesn't throw exceptions
        /// </summary>
        /// <param name="text1">The string</param>
        /// <param name="num1">The default value</param>
        /// <returns>An integer</returns>
        internal static int XTrim(string text1, int num1)
        {
            text1 = text1.Trim();

            try
            {
                // Blank input, or input that Convert.ToInt32 cannot parse as a decimal Int32,
                // returns the default value num1.
                if (text1 == "") { return num1; }

                return Convert.ToInt32(text1);
            }
            catch
            {
                return num1;
            }
        }

        /// <summary>
        /// Returns the string decoded from the passed byte array using the given code page.
        /// </summary>
        /// <param name="buffer1">byte array with the bytes of the string</param>
        /// <param name="num1">Code page</param>
        /// <returns>The decoded text</returns>
        public static string N3(byte[] buffer1, int num1)
        {
            Encoding encoding = Encoding.GetEncoding(num1);
            // The buffer is sized by GetCharCount, so GetChars fills it exactly.
            char[] chars = new char[encoding.GetCharCount(buffer1)];
            encoding.GetChars(buffer1, 0, buffer1.Length, chars, 0);

            return new string(chars);
        }

        /// <summary>
        /// Converts octet bytes to a character
        /// </summary>
        /// <param name="num3">First byte of the character</param>
        /// <param name="num4">Second byte of the character</param>
        /// <param name="num1">Id of the Codepage</param>
        /// <returns>character decoded</returns>
        internal static char N2(byte num3, byte num4, int num1)
        {
            int codePage;
            switch (num1)
            {
                case 1:
                    codePage = 932;
                    break;
                case 2:
                    codePage = 950;
                    break;
                case 3:
                    codePage = 949;
                    break;
                case 5:
                    codePage = 936;
                    break;
                default:
                    // Ids other than 1, 2, 3 and 5 map to code page 0. On .NET Framework,
                    // Encoding.GetEncoding(0) returns the system's default ANSI code page.
                    codePage = 0;
                    break;
            }
            string str;
            byte[] buffer1 = new byte[2];
            buffer1[0] = num3;
            buffer1[1] = num4;
            str = N3(buffer1, codePage);
            if (str != "")
            {
                return str[0];
            }
            // When the bytes decode to no characters, '\0' is returned. If they decode to several
            // characters, only the first is kept.
            return '\0';
        }

        /// <summary>
        /// Function that returns one character from octet's Bytes
        /// </summary>
        /// <param name="num1">Octet's first byte</param>
        /// <param name="num2">Octet's second byte</param>
        /// <param name="num3">Code Page Number</param>
        /// <param name="flag1">Status of Unic</param>
        /// <param name="flag2">Flag to Test</param>
        /// <param name="flag3">Injected flag</param>
        /// <returns>The Octed decoding</returns>
        internal static char N1(byte num1, byte num2, int num3, bool flag1, bool flag2, bool flag3)
        {
            // For \U+ markers, flag1 is true, so the two bytes always form one UTF-16 code unit:
            // high byte shifted left by 8, OR the low byte. For \M+ markers, the bytes are also
            // read this way when flag2 is false and flag3 is true. Otherwise they are decoded with
            // the marker's code page.
            if (flag1 || (!flag2 && flag3))
            {
                return Convert.ToChar((int)num1 << 8 | num2);
            }
            return N2(num1, num2, num3);
        }


        /// <summary>
        /// Converts a string representing a hex number to a native UInt64
        /// </summary>
        /// <param name="text1">The string with a Hex Number</param>
        /// <returns>The number value without exceptions</returns>

        internal static UInt64 Trim2(string text1)
        {
            if (text1 == null)
            {
                return 0;
            }

            text1 = text1.Trim();

            try
            {
                if (text1 == "")
                {
                    return 0;
                }

                // The literal "VDDIM_DEFAULT" maps to 1 and is not parsed as hex.
                if (text1 == "VDDIM_DEFAULT")
                {
                    return 1;
                }

                // AllowHexSpecifier accepts bare hex digits only. A "0x" prefix, overflow or any
                // other parse error makes the method return 0.
                return UInt64.Parse(text1, System.Globalization.NumberStyles.AllowHexSpecifier);
            }
            catch
            {
                return 0;
            }
        }


        /// <summary>
        /// Converts Unicode codes and code page Number
        /// </summary>
        /// <param name="text1">The String to parse</param>
        /// <param name="flag1">Status of Code Page</param>
        /// <param name="flag2">Invert the result</param>
        /// <returns>The string in native coding.</returns>
        public static string ConvertIt(string text1, bool flag1, bool flag2)
        {


            int index_Of_UNICODE;

            string text2 = string.Empty;
            string text3 = text1;
            bool replaced_Once = false;
            char val1_char = '\0';

            int index_of_CODEPAGE, num6, num8, num9, num10;
            string text5;
            int num11, num12;
            bool flag3;

            while (true)
            {
                index_Of_UNICODE = text3.IndexOf(@"\U+");
                index_of_CODEPAGE = text3.IndexOf(@"\M+");
                int num5 = -1;
                num6 = 0;

                if (((num5 > -1) &&
                    ((num5 < index_Of_UNICODE) && (index_Of_UNICODE > -1) || (index_Of_UNICODE == -1))) &&
                        ((num5 < index_of_CODEPAGE) && (index_of_CODEPAGE > -1) || (index_of_CODEPAGE == -1)))
                {
                    index_Of_UNICODE = num5;
                }
                else if ((index_Of_UNICODE != -1) || (index_of_CODEPAGE != -1))
                {
                    num6 = 5;
                    if ((index_of_CODEPAGE > -1) && ((index_of_CODEPAGE < index_Of_UNICODE) && (index_Of_UNICODE > -1) || (index_Of_UNICODE == -1)))
                    {
                        index_Of_UNICODE = index_of_CODEPAGE;
                        num6 = 6;
                    }
                }
                // A marker needs 2 + num6 characters after its backslash: 7 for \U+XXXX and 8 for
                // \M+nXXYY. A marker too close to the end stops the scan, so the trailing text is
                // left as it is.
                if ((index_Of_UNICODE == -1) || (index_Of_UNICODE >= (text3.Length - ((2 + num6) - 1))))
                {
                    // The remaining tail is appended only if an earlier marker was replaced.
                    // Otherwise text2 stays empty and the original string is returned at the end.
                    if (replaced_Once)
                    {
                        text2 = text2 + text3;
                    }
                    break;
                }
                if (num6 > 0) // found CODEPAGE
                {
                    if (num6 == 6)
                    {
                        // The single digit right after "\M+" selects the code page through N2,
                        // where 1, 2, 3 and 5 are the valid ids.
                        num8 = XTrim(text3.Substring((index_Of_UNICODE + num6) - 3, 1), 0);
                    }
                    else
                    {
                        num8 = 0;
                    }
                    // With num6 = 5, as in \U+00E9, the bytes are read at offsets 3 and 5, giving
                    // 0x00 and 0xE9, which combine to 'é'. With num6 = 6, as in \M+1XXYY, they are
                    // read at offsets 4 and 6. Hex that does not parse becomes byte 0.
                    val1_char = N1((byte)Trim2(text3.Substring((index_Of_UNICODE + num6) - 2, 2)), (byte)Trim2(text3.Substring(index_Of_UNICODE + num6, 2)), num8, num6 != 6, flag1, flag2);
                }
                else // found UNICODE
                {
                    num9 = (text3.Length - index_Of_UNICODE) - 2;
                    if (num9 < 3)
                    {
                        text5 = text3.Substring(index_Of_UNICODE + 2, num9);
                    }
                    else
                    {
                        text5 = text3.Substring(index_Of_UNICODE + 2, 3);
                    }
                    num10 = text5.Length;
                    num11 = 1;
                    while (num11 < num10)
                    {
                        if ((text5[num11] < '0') || (text5[num11] > '9'))
                        {
                            text5.ToCharArray()[num11] = '\0';
                            break;
                        }
                        num11++;
                    }
                    if (text5.Length == 3)
                    {
                        num12 = XTrim(text5, Convert.ToInt32('?'));
                    }
                    else
                    {
                        num12 = Convert.ToInt32('?');
                    }
                    num6 = (Convert.ToInt32((num12 > 0)) + Convert.ToInt32((num12 > 9))) + Convert.ToInt32((num12 > 99));
                    flag3 = (text5.Length > 2) && ((num6 == 0) || (text5 == string.Empty) || (text5[1] == '\0'));
                    if (flag3)
                    {
                        text2 = text2 + text3.Substring(0, index_Of_UNICODE - 1);
                        index_of_CODEPAGE = index_Of_UNICODE + 2;
                        text3 = text3.Substring(index_of_CODEPAGE, text3.Length - index_of_CODEPAGE);
                        replaced_Once = true;
                        continue;
                    }
                    val1_char = Convert.ToChar(num12);
                }
                text2 = text2 + text3.Substring(0, index_Of_UNICODE) + val1_char;
                // This skips the backslash, the letter and the payload, 7 or 8 characters in all,
                // so the next search starts after the consumed marker.
                index_of_CODEPAGE = (index_Of_UNICODE + 2) + num6;

                if ((text3.Length - index_of_CODEPAGE) < 0)
                {
                    break;
                }

                text3 = text3.Substring(index_of_CODEPAGE, text3.Length - index_of_CODEPAGE);
                replaced_Once = true;
            }

            // If the result is empty or only whitespace, the input is returned unchanged. This
            // also covers input that contains no markers at all.
            if ((text2.Trim() == string.Empty))
            {
                return text1;
            }

            return text2;
        }
    }
}

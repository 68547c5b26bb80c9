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
        /// <param name="text">The string</param>
        /// <param name="defaultValue">The default value</param>
        /// <returns>An integer</returns>
        internal static int ParseInt(string text, int defaultValue)
        {
            text = text.Trim();

            try
            {
                // Blank input, or input that Convert.ToInt32 cannot parse as a decimal Int32,
                // returns defaultValue.
                if (text == "") { return defaultValue; }

                return Convert.ToInt32(text);
            }
            catch
            {
                return defaultValue;
            }
        }

        /// <summary>
        /// Returns the string decoded from the passed byte array using the given code page.
        /// </summary>
        /// <param name="bytes">byte array with the bytes of the string</param>
        /// <param name="codePage">Code page</param>
        /// <returns>The decoded text</returns>
        public static string DecodeString(byte[] bytes, int codePage)
        {
            Encoding encoding = Encoding.GetEncoding(codePage);
            // The buffer is sized by GetCharCount, so GetChars fills it exactly.
            char[] chars = new char[encoding.GetCharCount(bytes)];
            encoding.GetChars(bytes, 0, bytes.Length, chars, 0);

            return new string(chars);
        }

        /// <summary>
        /// Converts octet bytes to a character
        /// </summary>
        /// <param name="highByte">First byte of the character</param>
        /// <param name="lowByte">Second byte of the character</param>
        /// <param name="codePageId">Id of the Codepage</param>
        /// <returns>character decoded</returns>
        internal static char DecodeChar(byte highByte, byte lowByte, int codePageId)
        {
            int codePage;
            switch (codePageId)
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
            byte[] bytes = new byte[2];
            bytes[0] = highByte;
            bytes[1] = lowByte;
            str = DecodeString(bytes, codePage);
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
        /// <param name="highByte">Octet's first byte</param>
        /// <param name="lowByte">Octet's second byte</param>
        /// <param name="codePageId">Code Page Number</param>
        /// <param name="isUnicode">True for a \U+ marker</param>
        /// <param name="byCodePage">ConvertIt's byCodePage</param>
        /// <param name="joinBytes">ConvertIt's joinBytes</param>
        /// <returns>The Octed decoding</returns>
        internal static char BytesToChar(byte highByte, byte lowByte, int codePageId, bool isUnicode, bool byCodePage, bool joinBytes)
        {
            // For \U+ markers, isUnicode is true, so the two bytes always form one UTF-16 code unit:
            // high byte shifted left by 8, OR the low byte. For \M+ markers, the bytes are also
            // read this way when byCodePage is false and joinBytes is true. Otherwise they are decoded with
            // the marker's code page.
            if (isUnicode || (!byCodePage && joinBytes))
            {
                return Convert.ToChar((int)highByte << 8 | lowByte);
            }
            return DecodeChar(highByte, lowByte, codePageId);
        }


        /// <summary>
        /// Converts a string representing a hex number to a native UInt64
        /// </summary>
        /// <param name="text">The string with a Hex Number</param>
        /// <returns>The number value without exceptions</returns>

        internal static UInt64 ParseHex(string text)
        {
            if (text == null)
            {
                return 0;
            }

            text = text.Trim();

            try
            {
                if (text == "")
                {
                    return 0;
                }

                // The literal "VDDIM_DEFAULT" maps to 1 and is not parsed as hex.
                if (text == "VDDIM_DEFAULT")
                {
                    return 1;
                }

                // AllowHexSpecifier accepts bare hex digits only. A "0x" prefix, overflow or any
                // other parse error makes the method return 0.
                return UInt64.Parse(text, System.Globalization.NumberStyles.AllowHexSpecifier);
            }
            catch
            {
                return 0;
            }
        }


        /// <summary>
        /// Converts Unicode codes and code page Number
        /// </summary>
        /// <param name="text">The String to parse</param>
        /// <param name="byCodePage">True: a \M+ marker is always decoded through its code page</param>
        /// <param name="joinBytes">When byCodePage is false, true joins a \M+ marker's bytes into one UTF-16 unit and false decodes them through the code page</param>
        /// <returns>The string in native coding.</returns>
        public static string ConvertIt(string text, bool byCodePage, bool joinBytes)
        {


            int escapeIndex;

            string result = string.Empty;
            string rest = text;
            bool replacedOnce = false;
            char decoded = '\0';

            int codePageIndex, escapeEnd, escapeLength, codePageId, charsLeft, digitCount;
            string digits;
            int i, code;
            bool noCode;

            while (true)
            {
                escapeIndex = rest.IndexOf(@"\U+");
                codePageIndex = rest.IndexOf(@"\M+");
                int unusedIndex = -1;
                escapeLength = 0;

                if (((unusedIndex > -1) &&
                    ((unusedIndex < escapeIndex) && (escapeIndex > -1) || (escapeIndex == -1))) &&
                        ((unusedIndex < codePageIndex) && (codePageIndex > -1) || (codePageIndex == -1)))
                {
                    escapeIndex = unusedIndex;
                }
                else if ((escapeIndex != -1) || (codePageIndex != -1))
                {
                    escapeLength = 5;
                    if ((codePageIndex > -1) && ((codePageIndex < escapeIndex) && (escapeIndex > -1) || (escapeIndex == -1)))
                    {
                        escapeIndex = codePageIndex;
                        escapeLength = 6;
                    }
                }
                // A marker needs 2 + escapeLength characters after its backslash: 7 for \U+XXXX and 8 for
                // \M+nXXYY. A marker too close to the end stops the scan, so the trailing text is
                // left as it is.
                if ((escapeIndex == -1) || (escapeIndex >= (rest.Length - ((2 + escapeLength) - 1))))
                {
                    // The remaining tail is appended only if an earlier marker was replaced.
                    // Otherwise result stays empty and the original string is returned at the end.
                    if (replacedOnce)
                    {
                        result = result + rest;
                    }
                    break;
                }
                if (escapeLength > 0) // found CODEPAGE
                {
                    if (escapeLength == 6)
                    {
                        // The single digit right after "\M+" selects the code page through DecodeChar,
                        // where 1, 2, 3 and 5 are the valid ids.
                        codePageId = ParseInt(rest.Substring((escapeIndex + escapeLength) - 3, 1), 0);
                    }
                    else
                    {
                        codePageId = 0;
                    }
                    // With escapeLength = 5, as in \U+00E9, the bytes are read at offsets 3 and 5, giving
                    // 0x00 and 0xE9, which combine to 'é'. With escapeLength = 6, as in \M+1XXYY, they are
                    // read at offsets 4 and 6. Hex that does not parse becomes byte 0.
                    decoded = BytesToChar((byte)ParseHex(rest.Substring((escapeIndex + escapeLength) - 2, 2)), (byte)ParseHex(rest.Substring(escapeIndex + escapeLength, 2)), codePageId, escapeLength != 6, byCodePage, joinBytes);
                }
                else // found UNICODE
                {
                    charsLeft = (rest.Length - escapeIndex) - 2;
                    if (charsLeft < 3)
                    {
                        digits = rest.Substring(escapeIndex + 2, charsLeft);
                    }
                    else
                    {
                        digits = rest.Substring(escapeIndex + 2, 3);
                    }
                    digitCount = digits.Length;
                    i = 1;
                    while (i < digitCount)
                    {
                        if ((digits[i] < '0') || (digits[i] > '9'))
                        {
                            digits.ToCharArray()[i] = '\0';
                            break;
                        }
                        i++;
                    }
                    if (digits.Length == 3)
                    {
                        code = ParseInt(digits, Convert.ToInt32('?'));
                    }
                    else
                    {
                        code = Convert.ToInt32('?');
                    }
                    escapeLength = (Convert.ToInt32((code > 0)) + Convert.ToInt32((code > 9))) + Convert.ToInt32((code > 99));
                    noCode = (digits.Length > 2) && ((escapeLength == 0) || (digits == string.Empty) || (digits[1] == '\0'));
                    if (noCode)
                    {
                        result = result + rest.Substring(0, escapeIndex - 1);
                        escapeEnd = escapeIndex + 2;
                        rest = rest.Substring(escapeEnd, rest.Length - escapeEnd);
                        replacedOnce = true;
                        continue;
                    }
                    decoded = Convert.ToChar(code);
                }
                result = result + rest.Substring(0, escapeIndex) + decoded;
                // This skips the backslash, the letter and the payload, 7 or 8 characters in all,
                // so the next search starts after the consumed marker.
                escapeEnd = (escapeIndex + 2) + escapeLength;

                if ((rest.Length - escapeEnd) < 0)
                {
                    break;
                }

                rest = rest.Substring(escapeEnd, rest.Length - escapeEnd);
                replacedOnce = true;
            }

            // If the result is empty or only whitespace, the input is returned unchanged. This
            // also covers input that contains no markers at all.
            if ((result.Trim() == string.Empty))
            {
                return text;
            }

            return result;
        }
    }
}

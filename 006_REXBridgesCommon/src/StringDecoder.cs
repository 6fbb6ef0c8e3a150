/*
 * Two string helpers. InvertCharacters replaces each character with 255 minus its low byte, so 'A'
 * (65) becomes char 190, and an empty input gives an empty result. DecodeBase64 turns Base64 text
 * into bytes and reads them as UTF-16 little-endian; Convert.FromBase64String throws
 * FormatException on malformed input.
 */
using System;
using System.Text;

internal class StringDecoder
{
        static bool stateFlag;
        static bool firstFlag = false;
        static bool secondFlag = false;
        static bool thirdFlag = false;

        internal static void Initialize(bool enable)
        {
        }

        internal static string InvertCharacters(string text)
        {
            string result = "";
            for (int i = 0; i < text.Length; i++)
            {
                char inverted = (char)(255 - (byte)text[i]);
                result += inverted;
            }
            return result;
        }

        internal static string DecodeBase64(string text)
        {
            byte[] bytes = Convert.FromBase64String(text);
            string decoded = Encoding.Unicode.GetString(bytes, 0, bytes.Length);
            return decoded;
        }

        internal static int GetValue()
        {
            return 0;
        }

        internal static object GetState()
        {
            return null;
        }

        internal static void Wait()
        {
        }
}

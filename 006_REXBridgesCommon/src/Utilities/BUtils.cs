using System;
using System.IO;
using System.Collections.Generic;

namespace REX.Bridges.Common.Utilities
{
    /// <summary>
    /// Class containing several generic utility methods.
    /// </summary>
    public abstract class BUtils
    {
        /// <summary>
        /// A helper method to generate an alpha sequence A to ZZ.
        /// </summary>
        /// <returns></returns>
        public static IEnumerable<String> GetAlphaIndex()
        {
            // Codes 65 to 90 are the letters A to Z, giving 26 single labels first.
            for (Int32 i = 65; i < 91; i++)
                yield return Char.ConvertFromUtf32(i);
            // Then 676 two-letter labels AA, AB ... ZZ, so the sequence holds 702 labels in all
            // and then ends.
            for (Int32 i = 65; i < 91; i++)
                for (Int32 j = 65; j < 91; j++)
                    yield return Char.ConvertFromUtf32(i) + Char.ConvertFromUtf32(j);
        }
        /// <summary>
        /// Convert a String to Byte array.
        /// </summary>
        /// <param name="input">Input string.</param>
        /// <returns>Byte array containing input string.</returns>
        public static Byte[] ConvertStringToBytes(String input)
        {
            var memStream = new MemoryStream();
            // The StreamWriter uses UTF-8 without a byte order mark; disposing it also closes the
            // MemoryStream, which ToArray still allows.
            using (var stream = new StreamWriter(memStream))
            {
                stream.Write(input);
                stream.Flush();
            }
            var buffer = memStream.ToArray();
            return buffer;
        }
        /// <summary>
        /// Convert a Byte array to String.
        /// </summary>
        /// <param name="bytes">Byte array.</param>
        /// <returns>String containing Byte array.</returns>
        public static String ConvertBytesToString(Byte[] bytes)
        {
            // StreamReader detects a byte order mark if present and otherwise reads UTF-8,
            // matching ConvertStringToBytes.
            var result = String.Empty;
            var memStream = new MemoryStream(bytes);
            memStream.Position = 0;
            using (var stream = new StreamReader(memStream))
            {
                result = stream.ReadToEnd();
            }
            return result;
        }
    }
}

using System;

namespace REX.Common
{
    /// <summary>
    /// Base64 text of binary data, as serialized extension data is stored in strings.
    /// </summary>
    public class Base64Encoder
    {
        private readonly byte[] source;

        public Base64Encoder(byte[] Source)
        {
            source = Source ?? new byte[0];
        }

        public char[] GetEncoded()
        {
            return Convert.ToBase64String(source).ToCharArray();
        }
    }

    /// <summary>
    /// Binary data back from its Base64 text.
    /// </summary>
    public class Base64Decoder
    {
        private readonly char[] source;

        public Base64Decoder(char[] Source)
        {
            source = Source ?? new char[0];
        }

        public byte[] GetDecoded()
        {
            return Convert.FromBase64CharArray(source, 0, source.Length);
        }
    }
}

using System;
using System.Text;

internal class TextTransforms
{
	internal static void ApplyFlag(bool b)
	{
	}

	internal static string InvertChars(string b)
	{
		string text = "";
		for (int i = 0; i < b.Length; i++)
		{
			// The byte cast keeps only the low 8 bits, so the result is always in 0..255; e.g. 'A'
			// (65) becomes 190.
			text += (char)(255 - (byte)b[i]);
		}
		return text;
	}

	internal static string DecodeBase64(string b)
	{
		byte[] bytes = Convert.FromBase64String(b);
		// Bytes are read as UTF-16 little-endian.
		string @string = Encoding.Unicode.GetString(bytes, 0, bytes.Length);
		return @string;
	}

	internal static int GetDefaultCount()
	{
		return 0;
	}

	internal static object GetNullValue()
	{
		return null;
	}

	internal static void DoNothing()
	{
	}
}

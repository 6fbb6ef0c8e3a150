using System;
using System.Resources;
using System.Text;
using System.Security.Cryptography;
internal class StringDecoder
{
	internal static void SetFlag (bool value)
	{
	}
	/// <summary>
	/// Each char is cast to byte first, so only its low 8 bits are kept; 'A' (65) becomes char 190.
	/// Applying it twice restores text only within 0-255.
	/// </summary>
	internal static string ComplementString (string text)
	{
		string result = "";
		for(int index = 0; index < text.Length; index++)
		 result += (char)(255 - (byte)text[index]);
		return result;
	}
	internal static string DecodeBase64Unicode (string text)
	{
		byte[] bytes = System.Convert.FromBase64String(text);
		// Bytes are read as UTF-16 little-endian, so an odd byte count leaves a trailing byte
		// unused.
		string result = System.Text.Encoding.Unicode.GetString(bytes, 0, bytes.Length);
		return result;
	}
	internal static int GetZeroValue()
	{
		return 0;
	}
	internal static object GetNullObject()
	{
		return null;
	}
	internal static void Noop()
	{
	}
}
internal class LookupTable
{
	internal static System.Collections.Generic.Dictionary <string, int> Lookup;
}

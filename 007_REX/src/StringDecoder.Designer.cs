internal class StringDecoder
{
  internal static void SetFlag(bool a)
  {
  }

  internal static string InvertChars(string a)
  {
    string b = "";
    for (int e = 0; e < a.Length; e++)
    {
      b = b + ((char) (byte) (((int) byte.MaxValue) - (int) (byte) a[e])).ToString();
    }
    return b;
  }

  internal static string FromBase64Unicode(string a)
  {
    byte[] bytes = System.Convert.FromBase64String(a);
    return System.Text.Encoding.Unicode.GetString(bytes, 0, bytes.Length);
  }

  internal static int GetDefaultIndex()
  {
    return 0;
  }

  internal static object GetDefaultValue()
  {
    return (object) null;
  }

  internal static void Placeholder()
  {
  }
}

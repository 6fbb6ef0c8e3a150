using System.Collections.Generic;

internal class StringIndex
{
  internal static Dictionary<string, int> KeyIndex;

  static StringIndex()
  {
  }
}

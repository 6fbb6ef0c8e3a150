/*
 * Ties a category record to a category type given by the struct type argument T, and prints it by
 * trimming T's full type name.
 */
using System;
using System.Drawing;

namespace REX.Bridges.Common.Bridge.ElementCategory
{
  [Serializable]
  public class BElementCategory<T> : BElementCategory where T : struct, IBElementCategoryType
  {
    private IBElementCategoryType _ElementCategoryType;

    // Methods 
    public BElementCategory(string text, string id, Image image) : base(text, id, image) { _ElementCategoryType = default(T); }
    public BElementCategory(BElementCategory category) : this(category.Text, category.Id, category.Image) { }
    public BElementCategory(BElementCategory category, Image image) : this(category.Text, category.Id, image) { }

    public override string ToString()
    {
      string s = typeof(T).Namespace;
      string n = typeof(T).FullName;
      // Drops the namespace plus 18 more characters from the start of T's full name, then removes
      // the '+' separators that .NET puts in nested type names.
      string l = n.Substring(s.Length + 18);
      l = l.Replace("+", "");
      return "{" + l + "=" + Text + "}";
    }

    // Properties 
    public override IBElementCategoryType ElementCategoryType { get { return _ElementCategoryType; } }
  }
}

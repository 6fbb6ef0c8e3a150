/*
 * Holds a mutable string whose equality operators compare by prefix: two values are equal when the
 * shorter one begins the longer, so "AB" == "ABC" is true.
 */
namespace TextValues
{
	internal class TextValue
	{
		private string value;
		public TextValue() {
			value = "";
		}
		
		/// <summary>
		/// Copies the other instance's text; Family must be non-null.
		/// </summary>
		public TextValue (TextValue Family) {
			value = Family.GetValue();
		}
		
		 public string GetValue () {
			return value;
		}
		
		 public void SetValue (string text) {
			value = text;
		}
		
		public virtual void Reset () {
			value = "";
		}
		
		/// <summary>
		/// Two nulls are equal, and a null never equals a non-null; != is the exact negation.
		/// </summary>
		public static bool operator == (TextValue first, TextValue second) {
			if ((object)first != null && (object)second != null && !MatchesPrefix(first.GetValue(), second.GetValue()))
			{
				return false;
			}
			if ((object)first == null && (object)second != null)
			{
				return false;
			}
			if ((object)first != null && (object)second == null)
			{
				return false;
			}
			return true;
		}
		
		public static bool operator != (TextValue first, TextValue second) {
			if (first == second)
			{
				return false;
			}
			return true;
		}
		
		/// <summary>
		/// The comparison is ordinal and case-sensitive, so "ab" does not match "AB".
		/// </summary>
		private static bool MatchesPrefix (string first, string second) {
			int length = first.Length;
			int length2 = second.Length;
			if (length <= length2)
			{
				string text = second.Substring(0, length);

                return text == first;
			}
			if (length > length2)
			{
				string text2 = first.Substring(0, length2);

                return text2 == second;
			}
			return false;
		}
	}
}

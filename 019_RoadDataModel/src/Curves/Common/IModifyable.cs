namespace RoadDataModel.Curves.Common
{
	/// <summary>
	/// newLength is the length of the element afterwards, not the amount added or cut. The end flag
	/// picks which end changes.
	/// </summary>
	public interface IModifyable
	{
		/// <summary>
		/// Extends this element by newLength
		/// </summary>
		/// <param name="newLength">new length of the element</param>
		/// <param name="end">extends this element by newLength at end. If false, extends at the beginning</param>
		void Extend(double newLength, bool end);
		/// <summary>
		/// Trims this element to new length
		/// </summary>
		/// <param name="newLength">new length of the element</param>
		/// <param name="end">trims this element by newLength at end. If false, trims at the beginning</param>
		void Trim(double newLength, bool end);
	}
}

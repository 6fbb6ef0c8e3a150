using RoadDataModel.Common;

namespace RoadDataModel.Curves.Common
{
	/// <summary>
	/// StartLength and EndLength are positions measured along the whole alignment, while Length is
	/// this element's own length.
	/// </summary>
	public interface IElement
	{
		/// <summary>
		/// Geometric length of a line or arc
		/// </summary>
		/// <returns>length in meters</returns>
		double CalculateLength();

		/// <summary>
		/// get tangent vector of this element's normal at specified point
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		double[] GetTangentParameters(SpaceXYZ point);

		/// <summary>
		/// alignment length to the beginning of this element
		/// </summary>
		double StartLength { get; set;}
		/// <summary>
		/// alignment length to the end of this element
		/// </summary>
		double EndLength { get; set;}

		/// <summary>
		/// 2D start coordinates of this element
		/// </summary>
		SpaceXYZ StartPoint { get; set;}
		/// <summary>
		/// 2D end coordinates of this element
		/// </summary>
		SpaceXYZ EndPoint { get; set;}
		/// <summary>
		/// geometric length of this element
		/// </summary>
		double Length { get; set;}
	}
}

using System;
using RoadDataModel.Common;
using RoadDataModel.Curves.Common;

namespace RoadDataModel.Curves.Horizontal
{
	/// <summary>
	/// Rotate turns the element by an angle in radians about the given point. Move shifts it by a
	/// vector.
	/// </summary>
	public interface IHorizontalElement : IElement, ICloneable
	{
		/// <summary>
		/// return coordinates of a point on centerline at specified length
		/// </summary>
		/// <returns>2D coordinates</returns>
		SpaceXYZ GetCenterCoordinates(double length);

		/// <summary>
		/// Proceses rotation operation on element
		/// </summary>
		/// <param name="angleRad">rotation angle in radians</param>
		/// <param name="rotationPoint">rotation center point</param>
		void Rotate(double angleRad, SpaceXYZ rotationPoint);

		/// <summary>
		/// proceses move operation on element
		/// </summary>
		/// <param name="movementVector">move vector</param>
		void Move(SpaceXYZ movementVector);
	}
}

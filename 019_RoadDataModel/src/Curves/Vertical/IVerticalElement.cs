/*
 * Vertical element contract: Z at a given length, a thickness-based move factor, translation and
 * cloning.
 */
using System;
using RoadDataModel.Common;
using RoadDataModel.Curves.Common;

namespace RoadDataModel.Curves.Vertical
{
	public interface IVerticalElement : IElement, ICloneable
	{
		double GetZCoordinate(double length);
		double FindZMoveFactorForThickness(double thickness, double length);

		void Move(SpaceXYZ movementVector);
	}
}

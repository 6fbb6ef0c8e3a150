/*
 * Yields the negated centre point of a surface as its movement vector, computed once at
 * construction, while the display text is formatted from the surface name on each read.
 */
using System;
using RoadDataModel.Topography;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Common
{
    [Serializable]
    public class MovementTopoCenter : IMovementDefinition
    {
        private SpaceXYZ _movementVector;
        private string _surfaceName;

        public MovementTopoCenter(Surface surface)
        {
            this._movementVector = GeomUtility.MultiplyVector(surface.CenterPoint, -1.0);
            this._surfaceName = surface.Name;
        }
        
        public SpaceXYZ GetMovementVector()
        {
            return this._movementVector;
        }

        public string DisplayName
        {
            get
            {
                return String.Format(Texts.SURFACE_CENTER, this._surfaceName);
            }
        }
    }
}

/*
 * Holds a movement vector and name supplied by the caller and returns both unchanged; unlike the
 * centre-based movements, the given vector is not negated here.
 */
using System;

namespace RoadDataModel.Common
{
    [Serializable]
    public class MovementOtherProject : IMovementDefinition
    {
         private SpaceXYZ _movementVector;
         private string _name;

         public MovementOtherProject(string projectName, SpaceXYZ projectCenter)
         {
             this._name = projectName;
             this._movementVector = projectCenter;
         }
        
        public SpaceXYZ GetMovementVector()
        {
            return this._movementVector;
        }

        public string DisplayName
        {
            get
            {
                return this._name;
            }
        }
    }
}

/*
 * Supplies a movement vector that brings a cross section's station point to the origin. The point
 * at the section's station is negated, taken on MemberOf with its vertical profile when MemberOf
 * is set, otherwise on ParentAlignment. The display text is built once in the constructor from the
 * section text with its alignment name in brackets.
 */
using System;
using System.Linq;
using System.Text;

namespace RoadDataModel.Common
{
    [Serializable]
    public class MovementCrossection : IMovementDefinition
    {
        private string _describe;
        private RoadDataModel.Road.CrossSection _cs;
        
        public MovementCrossection(RoadDataModel.Road.CrossSection cs)
        {
            StringBuilder sb = new StringBuilder(cs.ToString()).Append(" (").Append(cs.ParentAlignment.Name).Append(")");
            this._describe = sb.ToString();
            this._cs = cs;
        }

        public SpaceXYZ GetMovementVector()
        {

            if (this._cs.MemberOf != null)
            {
                return GeomUtility.MultiplyVector(
                    this._cs.MemberOf.GetPointAtLength(this._cs.Sta, this._cs.MemberOf.VerticalProfile),
                    -1.0);
            }
            else
            {
                return GeomUtility.MultiplyVector(
                    this._cs.ParentAlignment.GetPointAtLength(this._cs.Sta),
                    -1.0);
            }
        }

        public string DisplayName
        {
            get
            {
                return this._describe;
            }
        }
    }
}

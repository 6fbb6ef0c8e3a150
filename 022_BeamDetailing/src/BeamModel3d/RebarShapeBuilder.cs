using System;
using REX.Common.Reinforcement;
using HookModels;

namespace BeamModel3d
{
    /// <summary>
    /// The segments (straight parts, bends and hooks) of one computed bar or stirrup for the 3D
    /// reinforcement model: the column module's bar shape builder, made from a beam placement
    /// (stirrup or link) or bar. Hook angles arrive in degrees and are passed on in radians.
    /// The model builder calls the base class's HasNodeCover (node cover at free ends) and TryGetShapes (segments).
    /// </summary>
    internal class RebarShapeBuilder : BarShapes.BarShapeBuilder
    {
        public RebarShapeBuilder(double[] points, double[] normvec, double[] hookvec, double diam, double bendDiam, double hookBendDiam, double hookStart, double hookStartLen, double hookEnd, double hookEndLen)
            : base(points, normvec, hookvec, diam, bendDiam, hookBendDiam, hookStart, hookStartLen, hookEnd, hookEndLen)
        {
        }

        /// <summary>
        /// A stirrup or link: its outline, plane normal, hook direction, diameter, bend diameters
        /// and its two hooks (angle in degrees and length).
        /// </summary>
        public RebarShapeBuilder(PlacementModels.RebarPlacement placement)
            : this(placement.Points, placement.Normal, placement.HookVector, placement.ShapeDiameter, placement.ShapeBendDiameter, placement.ShapeHookBendDiameter,
                  Math.PI * placement.ShapeStartHookAngle / 180.0, placement.ShapeStartHookLength, Math.PI * placement.ShapeEndHookAngle / 180.0, placement.ShapeEndHookLength)
        {
        }

        /// <summary>
        /// A longitudinal bar: its points, plane normal, hook direction, diameter, bend diameters
        /// and its two hooks (angle in degrees and length).
        /// </summary>
        public RebarShapeBuilder(BarHookData bar)
            : this(bar.BarPoints, bar.Normal, bar.StartHookDirection, bar.ShapeDiameter, bar.ShapeBendDiameter, bar.ShapeHookBendDiameter,
                  Math.PI * bar.ShapeStartHookAngle / 180.0, bar.ShapeStartHookLength, Math.PI * bar.ShapeEndHookAngle / 180.0, bar.ShapeEndHookLength)
        {
        }
    }
}

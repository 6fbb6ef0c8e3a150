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
            : this(placement.SkZqs7Jkb, placement.Cl6MNZXno, placement.C0ZNNIVp3, placement.xEx8nlQ3u, placement.jX05R5X9y, placement.FyUy9rSRq,
                  Math.PI * placement.jbspHMLw5 / 180.0, placement.QDMWQDanu, Math.PI * placement.EjqDPSdW5 / 180.0, placement.GSYekgkro)
        {
        }

        /// <summary>
        /// A longitudinal bar: its points, plane normal, hook direction, diameter, bend diameters
        /// and its two hooks (angle in degrees and length).
        /// </summary>
        public RebarShapeBuilder(BarHookData bar)
            : this(bar.SkZqs7Jkb, bar.QDMWQDanu, bar.xEx8nlQ3u, bar.C0ZNNIVp3, bar.ispStMuOT, bar.jX05R5X9y,
                  Math.PI * bar.rNLmb31dE / 180.0, bar.RjVu2Cc5d, Math.PI * bar.Cl6MNZXno / 180.0, bar.gsUE9OLJM)
        {
        }
    }
}

using System;
using HookModels;

namespace BeamSectionDesign
{
    /// <summary>
    /// A longitudinal bar of the layout: its points (x, y, z triples; z along the beam), the
    /// direction across the section its hooks bend to (the normal of its plane kept), the
    /// directions of its start and end hooks, the
    /// bar data (diameter, steel, bend diameters, hook angles and lengths) and the bar record.
    /// xdQAH0pTv gives the bar.
    /// </summary>
    internal class RebarSegmentBuilder
    {
        private readonly BarHookData bar;

        public RebarSegmentBuilder(double[] points, double[] direction, double[] startDirection, double[] endDirection, int count,
            double startHookAngle, double endHookAngle, double diameter, string steel, double bendDiameter, double hookBendDiameter,
            int record, double startHookLength, double endHookLength)
        {
            count = Math.Min(count, points.Length / 3);
            double[] barPoints = new double[count * 3];
            Array.Copy(points, barPoints, barPoints.Length);
            double[] ends = new double[6];
            Array.Copy(startDirection, 0, ends, 0, 3);
            Array.Copy(endDirection, 0, ends, 3, 3);

            bar = new BarHookData();
            bar.SkZqs7Jkb = barPoints;
            bar.EjqDPSdW5 = ends;
            // the normal of the bar's plane (as the 3D model and the host's bars read it): across the
            // direction its hooks bend to and the beam's axis (z)
            bar.QDMWQDanu = new double[] { direction[1], -direction[0], 0 };
            bar.xEx8nlQ3u = (double[])startDirection.Clone();
            bar.oieiDr9xW = (double[])endDirection.Clone();
            bar.C0ZNNIVp3 = diameter;
            bar.BarDiameter = diameter;
            bar.Diameter = diameter;
            bar.ispStMuOT = bendDiameter;
            bar.BendDiameter = bendDiameter;
            bar.jX05R5X9y = hookBendDiameter;
            bar.HookBendDiameter = hookBendDiameter;
            bar.rNLmb31dE = (int)Math.Round(startHookAngle);
            bar.StartHookAngle = bar.rNLmb31dE;
            bar.RjVu2Cc5d = startHookLength;
            bar.StartHookLength = startHookLength;
            bar.Cl6MNZXno = (int)Math.Round(endHookAngle);
            bar.EndHookAngle = bar.Cl6MNZXno;
            bar.gsUE9OLJM = endHookLength;
            bar.EndHookLength = endHookLength;
            bar.mxwHl4KSY = steel;
            bar.Steel = steel;
            bar.SteelName = steel;
            bar.Material = steel;
            bar.RecordIndex = record;
        }

        /// <summary>
        /// The bar.
        /// </summary>
        public BarHookData xdQAH0pTv()
        {
            return bar;
        }
    }
}

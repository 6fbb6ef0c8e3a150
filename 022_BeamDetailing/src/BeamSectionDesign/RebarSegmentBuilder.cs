using System;
using HookModels;

namespace BeamSectionDesign
{
    /// <summary>
    /// A longitudinal bar of the layout: its points (x, y, z triples; z along the beam), the
    /// direction across the section its hooks bend to (the normal of its plane kept), the
    /// directions of its start and end hooks, the
    /// bar data (diameter, steel, bend diameters, hook angles and lengths) and the bar record.
    /// GetBar gives the bar.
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
            bar.BarPoints = barPoints;
            bar.Directions = ends;
            // the normal of the bar's plane (as the 3D model and the host's bars read it): across the
            // direction its hooks bend to and the beam's axis (z)
            bar.Normal = new double[] { direction[1], -direction[0], 0 };
            bar.StartHookDirection = (double[])startDirection.Clone();
            bar.EndHookDirection = (double[])endDirection.Clone();
            bar.ShapeDiameter = diameter;
            bar.BarDiameter = diameter;
            bar.Diameter = diameter;
            bar.ShapeBendDiameter = bendDiameter;
            bar.BendDiameter = bendDiameter;
            bar.ShapeHookBendDiameter = hookBendDiameter;
            bar.HookBendDiameter = hookBendDiameter;
            bar.ShapeStartHookAngle = (int)Math.Round(startHookAngle);
            bar.StartHookAngle = bar.ShapeStartHookAngle;
            bar.ShapeStartHookLength = startHookLength;
            bar.StartHookLength = startHookLength;
            bar.ShapeEndHookAngle = (int)Math.Round(endHookAngle);
            bar.EndHookAngle = bar.ShapeEndHookAngle;
            bar.ShapeEndHookLength = endHookLength;
            bar.EndHookLength = endHookLength;
            bar.SteelGrade = steel;
            bar.Steel = steel;
            bar.SteelName = steel;
            bar.Material = steel;
            bar.RecordIndex = record;
        }

        /// <summary>
        /// The bar.
        /// </summary>
        public BarHookData GetBar()
        {
            return bar;
        }
    }
}

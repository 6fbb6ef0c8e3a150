using System;
using System.Collections.Generic;

using Rcad.Common;
using REX.Common.Reinforcement;

namespace FootingReinforcement
{
    /// <summary>
    /// Turns a bar's polyline into the shape segments of the detailing host's model: one line
    /// segment per point (each segment runs from its point to the next one). A stirrup around a
    /// round column becomes one circle through three points of the polyline.
    /// </summary>
    internal class ShapeDataBuilder
    {
        private readonly BarGeometry bar;
        private bool roundColumn;
        private bool stirrupMode;

        public ShapeDataBuilder(BarGeometry bar)
        {
            this.bar = bar;
        }

        public void SetRoundColumn(bool value) { roundColumn = value; }
        public void SetStirrupMode(bool value) { stirrupMode = value; }

        /// <summary>
        /// False when the bar has fewer than two points (nothing to draw).
        /// </summary>
        public bool TryBuild(out AREXRO3dShapeData[] shapes)
        {
            shapes = null;
            int n = bar == null || bar.Points == null ? 0 : bar.Points.Length / 3;
            if (n < 2) return false;
            List<AREXRO3dShapeData> list = new List<AREXRO3dShapeData>();
            if (stirrupMode && roundColumn && n >= 3)
            {
                AREXRO3dShapeData circle = new AREXRO3dShapeData();
                circle.SegType = AREXRO3dSegment.Circle;
                circle.Points = new RCADPointArray();
                for (int i = 0; i < 3; i++) circle.Points.Add(Point(i * (n - 1) / 3));
                list.Add(circle);
            }
            else
            {
                for (int i = 0; i < n - 1; i++)
                {
                    AREXRO3dShapeData line = new AREXRO3dShapeData();
                    line.SegType = AREXRO3dSegment.Segment;
                    line.Points = new RCADPointArray();
                    line.Points.Add(Point(i));
                    line.Points.Add(Point(i + 1));
                    list.Add(line);
                }
            }
            shapes = list.ToArray();
            return true;
        }

        private RCADPoint Point(int index)
        {
            return new RCADPoint(bar.Points[3 * index], bar.Points[3 * index + 1], bar.Points[3 * index + 2]);
        }
    }
}

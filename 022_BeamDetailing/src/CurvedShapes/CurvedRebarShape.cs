using System.Collections.Generic;
using System.IO;
using REX.Common.Geometry;
using HookModels;

namespace CurvedShapes
{
    /// <summary>
    /// The shape of one bent longitudinal bar: the computed bar (points, diameter, hooks) with
    /// its names and its local coordinate system. The handlers wrap each computed bar in one to
    /// store it, move it into the drawing system and hand its segment lengths to the detailing
    /// host. xdQAH0pTv, ep and oieiDr9xW are the names the drawers and the design data use for
    /// GetBarData, Read and Write; __n4d35023547cab0761c3b2192 is the drawers' name for
    /// transformBar.
    /// </summary>
    internal class CurvedRebarShape
    {
        private BarHookData bar;

        public string Cl6MNZXno = "";
        public string Name = "";
        public string TypeName = "";
        public string Mark = "";
        public DesignModes.DesignMode Arrangement;
        public TransformDbl xEx8nlQ3u = new TransformDbl();

        public CurvedRebarShape()
        {
        }

        public CurvedRebarShape(BarHookData bar)
        {
            this.bar = bar;
        }

        public CurvedRebarShape(CurvedRebarShape source)
        {
            bar = source.bar;
            if (source.bar.BarPoints != null) bar.BarPoints = (double[])source.bar.BarPoints.Clone();
            if (source.bar.Directions != null) bar.Directions = (double[])source.bar.Directions.Clone();
            Cl6MNZXno = source.Cl6MNZXno;
            Name = source.Name;
            TypeName = source.TypeName;
            Mark = source.Mark;
            Arrangement = source.Arrangement;
            xEx8nlQ3u = new TransformDbl(source.xEx8nlQ3u);
        }

        public BarHookData GetBarData()
        {
            return bar;
        }

        public BarHookData GetBarInfo()
        {
            return bar;
        }

        public BarHookData GetHookData()
        {
            return bar;
        }

        public BarHookData GetPlacement()
        {
            return bar;
        }

        public BarHookData xdQAH0pTv()
        {
            return bar;
        }

        public void SetBarInfo(BarHookData value)
        {
            bar = value;
        }

        /// <summary>
        /// Moves the bar points and directions and the local system by the transform.
        /// </summary>
        public void transformBar(TransformDbl transform)
        {
            bar.BarPoints = ShapeStorage.TransformPoints(bar.BarPoints, transform);
            bar.Directions = ShapeStorage.TransformVectors(bar.Directions, transform);
            xEx8nlQ3u = Combine(transform, xEx8nlQ3u);
        }

        public void __n4d35023547cab0761c3b2192(TransformDbl transform)
        {
            transformBar(transform);
        }

        /// <summary>
        /// The bar's segment lengths keyed A, B, C... in point order.
        /// </summary>
        public void mxwHl4KSY(out SortedList<string, double> parameters)
        {
            parameters = ShapeStorage.SegmentLengths(bar.BarPoints);
        }

        /// <summary>
        /// True when the other shape has the same diameter and the same segment lengths (within
        /// 1E-6), so both bars can share one shape definition.
        /// </summary>
        public bool LYKVC0rCp(CurvedRebarShape other)
        {
            if (other == null || System.Math.Abs(other.bar.Diameter - bar.Diameter) > 1E-6)
                return false;
            SortedList<string, double> mine = ShapeStorage.SegmentLengths(bar.BarPoints);
            SortedList<string, double> theirs = ShapeStorage.SegmentLengths(other.bar.BarPoints);
            if (mine.Count != theirs.Count)
                return false;
            for (int i = 0; i < mine.Count; i++)
            {
                if (System.Math.Abs(mine.Values[i] - theirs.Values[i]) > 1E-6)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Same shape as the other bar and the same bar type name.
        /// </summary>
        public bool SkZqs7Jkb(CurvedRebarShape other, string typeName)
        {
            return LYKVC0rCp(other) && TypeName == typeName;
        }

        public void Write(ref BinaryWriter writer)
        {
            writer.Write(Cl6MNZXno ?? "");
            writer.Write(Name ?? "");
            writer.Write(TypeName ?? "");
            writer.Write(Mark ?? "");
            writer.Write((int)Arrangement);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.Origin);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.BasisX);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.BasisY);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.BasisZ);
            ShapeStorage.WriteBar(writer, bar);
        }

        public bool Read(ref BinaryReader reader)
        {
            try
            {
                Cl6MNZXno = reader.ReadString();
                Name = reader.ReadString();
                TypeName = reader.ReadString();
                Mark = reader.ReadString();
                Arrangement = (DesignModes.DesignMode)reader.ReadInt32();
                xEx8nlQ3u = new TransformDbl();
                xEx8nlQ3u.Origin = ShapeStorage.ReadArray(reader);
                xEx8nlQ3u.BasisX = ShapeStorage.ReadArray(reader);
                xEx8nlQ3u.BasisY = ShapeStorage.ReadArray(reader);
                xEx8nlQ3u.BasisZ = ShapeStorage.ReadArray(reader);
                bar = ShapeStorage.ReadBar(reader);
                return true;
            }
            catch (EndOfStreamException)
            {
                return false;
            }
        }

        public void oieiDr9xW(ref BinaryWriter writer)
        {
            Write(ref writer);
        }

        public bool ep(ref BinaryReader reader)
        {
            return Read(ref reader);
        }

        /// <summary>
        /// The system of a local frame placed by the outer transform: the frame's origin and axes
        /// expressed in the outer system.
        /// </summary>
        internal static TransformDbl Combine(TransformDbl outer, TransformDbl local)
        {
            TransformDbl result = new TransformDbl();
            result.Origin = ShapeStorage.TransformPoints(local.Origin, outer);
            result.BasisX = ShapeStorage.TransformVectors(local.BasisX, outer);
            result.BasisY = ShapeStorage.TransformVectors(local.BasisY, outer);
            result.BasisZ = ShapeStorage.TransformVectors(local.BasisZ, outer);
            return result;
        }
    }
}

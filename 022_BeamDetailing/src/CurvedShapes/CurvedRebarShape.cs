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
    /// host.
    /// </summary>
    internal class CurvedRebarShape
    {
        private BarHookData bar;

        public string Identifier = "";
        public string Name = "";
        public string TypeName = "";
        public string Mark = "";
        public DesignModes.DesignMode Arrangement;
        public TransformDbl LocalSystem = new TransformDbl();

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
            Identifier = source.Identifier;
            Name = source.Name;
            TypeName = source.TypeName;
            Mark = source.Mark;
            Arrangement = source.Arrangement;
            LocalSystem = new TransformDbl(source.LocalSystem);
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
            LocalSystem = Combine(transform, LocalSystem);
        }

        /// <summary>
        /// The bar's segment lengths keyed A, B, C... in point order.
        /// </summary>
        public void GetSegmentLengths(out SortedList<string, double> parameters)
        {
            parameters = ShapeStorage.SegmentLengths(bar.BarPoints);
        }

        /// <summary>
        /// True when the other shape has the same diameter and the same segment lengths (within
        /// 1E-6), so both bars can share one shape definition.
        /// </summary>
        public bool HasSameShape(CurvedRebarShape other)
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
        public bool HasSameShapeAndType(CurvedRebarShape other, string typeName)
        {
            return HasSameShape(other) && TypeName == typeName;
        }

        public void Write(ref BinaryWriter writer)
        {
            writer.Write(Identifier ?? "");
            writer.Write(Name ?? "");
            writer.Write(TypeName ?? "");
            writer.Write(Mark ?? "");
            writer.Write((int)Arrangement);
            ShapeStorage.WriteArray(writer, LocalSystem.Origin);
            ShapeStorage.WriteArray(writer, LocalSystem.BasisX);
            ShapeStorage.WriteArray(writer, LocalSystem.BasisY);
            ShapeStorage.WriteArray(writer, LocalSystem.BasisZ);
            ShapeStorage.WriteBar(writer, bar);
        }

        public bool Read(ref BinaryReader reader)
        {
            try
            {
                Identifier = reader.ReadString();
                Name = reader.ReadString();
                TypeName = reader.ReadString();
                Mark = reader.ReadString();
                Arrangement = (DesignModes.DesignMode)reader.ReadInt32();
                LocalSystem = new TransformDbl();
                LocalSystem.Origin = ShapeStorage.ReadArray(reader);
                LocalSystem.BasisX = ShapeStorage.ReadArray(reader);
                LocalSystem.BasisY = ShapeStorage.ReadArray(reader);
                LocalSystem.BasisZ = ShapeStorage.ReadArray(reader);
                bar = ShapeStorage.ReadBar(reader);
                return true;
            }
            catch (EndOfStreamException)
            {
                return false;
            }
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

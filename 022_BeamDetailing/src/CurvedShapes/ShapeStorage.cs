using System.Collections.Generic;
using System.IO;
using REX.Common.Geometry;
using HookModels;

namespace CurvedShapes
{
    using PlacementModels;
    /// <summary>
    /// Shared work of the bar and stirrup shape wrappers: writing and reading the computed bars,
    /// moving their points into another coordinate system and listing their segment lengths.
    /// </summary>
    internal static class ShapeStorage
    {
        public static void WriteArray(BinaryWriter writer, double[] values)
        {
            // -1 marks a missing array, so a null array reads back as null.
            if (values == null)
            {
                writer.Write(-1);
                return;
            }
            writer.Write(values.Length);
            foreach (double value in values)
                writer.Write(value);
        }

        public static double[] ReadArray(BinaryReader reader)
        {
            int count = reader.ReadInt32();
            if (count < 0)
                return null;
            double[] values = new double[count];
            for (int i = 0; i < count; i++)
                values[i] = reader.ReadDouble();
            return values;
        }

        public static void WriteBar(BinaryWriter writer, BarHookData data)
        {
            WriteArray(writer, data.SkZqs7Jkb);
            writer.Write(data.Diameter);
            writer.Write(data.Material ?? "");
            writer.Write(data.C0ZNNIVp3);
            writer.Write(data.FsuY0qLRk);
            writer.Write(data.RecordIndex);
            WriteArray(writer, data.EjqDPSdW5);
            writer.Write(data.mxwHl4KSY ?? "");
            writer.Write(data.Cl6MNZXno);
            writer.Write(data.rNLmb31dE);
            writer.Write(data.HookTypeIndex);
            WriteArray(writer, data.QDMWQDanu);
            writer.Write(data.gsUE9OLJM);
            writer.Write(data.RjVu2Cc5d);
            writer.Write(data.Alpha);
            writer.Write(data.Beta);
            writer.Write(data.UoYhPEtV5);
            writer.Write(data.BarIndex);
            writer.Write(data.EndHook);
            writer.Write(data.EndHookLength);
            writer.Write(data.Grade);
            writer.Write(data.ispStMuOT);
            writer.Write(data.StartHook);
            writer.Write(data.StartHookLength);
            writer.Write(data.Steel ?? "");
            writer.Write(data.BendDiameter);
            writer.Write(data.EndHookAngle);
            writer.Write(data.GSYekgkro);
            writer.Write(data.HookBendDiameter);
            writer.Write(data.jX05R5X9y);
            WriteArray(writer, data.oieiDr9xW);
            writer.Write(data.StartHookAngle);
            writer.Write(data.Angle);
            writer.Write(data.Angle2);
            writer.Write(data.BarDiameter);
            writer.Write(data.BarId);
            writer.Write(data.EndAngle);
            writer.Write(data.EndDirection);
            writer.Write(data.Name ?? "");
            writer.Write(data.StandardBendDiamBar);
            writer.Write(data.StandardBendDiamHook);
            writer.Write(data.StartAngle);
            writer.Write(data.StartDirection);
            writer.Write(data.SteelName ?? "");
            writer.Write(data.tl);
            WriteArray(writer, data.xEx8nlQ3u);
            writer.Write(data.ShapeName ?? "");
        }

        public static BarHookData ReadBar(BinaryReader reader)
        {
            BarHookData data = new BarHookData();
            data.SkZqs7Jkb = ReadArray(reader);
            data.Diameter = reader.ReadDouble();
            data.Material = reader.ReadString();
            data.C0ZNNIVp3 = reader.ReadDouble();
            data.FsuY0qLRk = reader.ReadInt32();
            data.RecordIndex = reader.ReadInt32();
            data.EjqDPSdW5 = ReadArray(reader);
            data.mxwHl4KSY = reader.ReadString();
            data.Cl6MNZXno = reader.ReadInt32();
            data.rNLmb31dE = reader.ReadInt32();
            data.HookTypeIndex = reader.ReadInt32();
            data.QDMWQDanu = ReadArray(reader);
            data.gsUE9OLJM = reader.ReadDouble();
            data.RjVu2Cc5d = reader.ReadDouble();
            data.Alpha = reader.ReadDouble();
            data.Beta = reader.ReadDouble();
            data.UoYhPEtV5 = reader.ReadInt32();
            data.BarIndex = reader.ReadInt32();
            data.EndHook = reader.ReadInt32();
            data.EndHookLength = reader.ReadDouble();
            data.Grade = reader.ReadDouble();
            data.ispStMuOT = reader.ReadDouble();
            data.StartHook = reader.ReadInt32();
            data.StartHookLength = reader.ReadDouble();
            data.Steel = reader.ReadString();
            data.BendDiameter = reader.ReadDouble();
            data.EndHookAngle = reader.ReadInt32();
            data.GSYekgkro = reader.ReadDouble();
            data.HookBendDiameter = reader.ReadDouble();
            data.jX05R5X9y = reader.ReadDouble();
            data.oieiDr9xW = ReadArray(reader);
            data.StartHookAngle = reader.ReadInt32();
            data.Angle = reader.ReadInt32();
            data.Angle2 = reader.ReadInt32();
            data.BarDiameter = reader.ReadDouble();
            data.BarId = reader.ReadInt32();
            data.EndAngle = reader.ReadInt32();
            data.EndDirection = reader.ReadInt32();
            data.Name = reader.ReadString();
            data.StandardBendDiamBar = reader.ReadDouble();
            data.StandardBendDiamHook = reader.ReadDouble();
            data.StartAngle = reader.ReadInt32();
            data.StartDirection = reader.ReadInt32();
            data.SteelName = reader.ReadString();
            data.tl = reader.ReadInt32();
            data.xEx8nlQ3u = ReadArray(reader);
            data.ShapeName = reader.ReadString();
            return data;
        }

        public static void WritePlacement(BinaryWriter writer, RebarPlacement data)
        {
            WriteArray(writer, data.SkZqs7Jkb);
            writer.Write(data.BarDiameter);
            WriteArray(writer, data.RjVu2Cc5d);
            writer.Write(data.xEx8nlQ3u);
            WriteArray(writer, data.Cl6MNZXno);
            writer.Write(data.EjqDPSdW5);
            writer.Write(data.jbspHMLw5);
            writer.Write(data.GSYekgkro);
            writer.Write(data.mjGxX9gfX);
            writer.Write(data.QDMWQDanu);
            writer.Write(data.Diameter);
            writer.Write(data.gsUE9OLJM ?? "");
            writer.Write(data.Steel ?? "");
            WriteArray(writer, data.C0ZNNIVp3);
            writer.Write(data.EndHookLength);
            WriteArray(writer, data.ls);
            writer.Write(data.RecordIndex);
            writer.Write(data.StartHookLength);
            writer.Write(data.HookTypeIndex);
            writer.Write(data.jX05R5X9y);
            writer.Write(data.FyUy9rSRq);
            WriteArray(writer, data.Direction);
            writer.Write(data.UoYhPEtV5);
            writer.Write(data.BendDiameter);
            writer.Write(data.EndHook);
            writer.Write(data.EndHookAngle);
            writer.Write(data.Grade);
            writer.Write(data.HookBendDiameter);
            writer.Write(data.StartHook);
            writer.Write(data.StartHookAngle);
            writer.Write(data.BarIndex);
            writer.Write(data.EndDirection);
            writer.Write(data.ispStMuOT);
            writer.Write(data.StartDirection);
            writer.Write(data.BarId);
            writer.Write(data.EndAngle);
            writer.Write(data.mxwHl4KSY);
            writer.Write(data.Name ?? "");
            writer.Write(data.oieiDr9xW);
            writer.Write(data.StartAngle);
            writer.Write(data.SteelName ?? "");
            writer.Write(data.ShapeName ?? "");
        }

        public static RebarPlacement ReadPlacement(BinaryReader reader)
        {
            RebarPlacement data = new RebarPlacement();
            data.SkZqs7Jkb = ReadArray(reader);
            data.BarDiameter = reader.ReadDouble();
            data.RjVu2Cc5d = ReadArray(reader);
            data.xEx8nlQ3u = reader.ReadDouble();
            data.Cl6MNZXno = ReadArray(reader);
            data.EjqDPSdW5 = reader.ReadInt32();
            data.jbspHMLw5 = reader.ReadInt32();
            data.GSYekgkro = reader.ReadDouble();
            data.mjGxX9gfX = reader.ReadInt32();
            data.QDMWQDanu = reader.ReadDouble();
            data.Diameter = reader.ReadDouble();
            data.gsUE9OLJM = reader.ReadString();
            data.Steel = reader.ReadString();
            data.C0ZNNIVp3 = ReadArray(reader);
            data.EndHookLength = reader.ReadDouble();
            data.ls = ReadArray(reader);
            data.RecordIndex = reader.ReadInt32();
            data.StartHookLength = reader.ReadDouble();
            data.HookTypeIndex = reader.ReadInt32();
            data.jX05R5X9y = reader.ReadDouble();
            data.FyUy9rSRq = reader.ReadDouble();
            data.Direction = ReadArray(reader);
            data.UoYhPEtV5 = reader.ReadInt32();
            data.BendDiameter = reader.ReadDouble();
            data.EndHook = reader.ReadInt32();
            data.EndHookAngle = reader.ReadInt32();
            data.Grade = reader.ReadDouble();
            data.HookBendDiameter = reader.ReadDouble();
            data.StartHook = reader.ReadInt32();
            data.StartHookAngle = reader.ReadInt32();
            data.BarIndex = reader.ReadInt32();
            data.EndDirection = reader.ReadInt32();
            data.ispStMuOT = reader.ReadDouble();
            data.StartDirection = reader.ReadInt32();
            data.BarId = reader.ReadInt32();
            data.EndAngle = reader.ReadInt32();
            data.mxwHl4KSY = reader.ReadInt32();
            data.Name = reader.ReadString();
            data.oieiDr9xW = reader.ReadBoolean();
            data.StartAngle = reader.ReadInt32();
            data.SteelName = reader.ReadString();
            data.ShapeName = reader.ReadString();
            return data;
        }

        /// <summary>
        /// Maps x, y, z triples from the local system of the transform into its parent system:
        /// origin plus the coordinates along the three basis vectors.
        /// </summary>
        public static double[] TransformPoints(double[] points, TransformDbl transform)
        {
            return Transform(points, transform, true);
        }

        /// <summary>
        /// Like TransformPoints, without the origin, for direction vectors.
        /// </summary>
        public static double[] TransformVectors(double[] vectors, TransformDbl transform)
        {
            return Transform(vectors, transform, false);
        }

        private static double[] Transform(double[] values, TransformDbl transform, bool withOrigin)
        {
            if (values == null || transform == null)
                return values;
            double[] result = new double[values.Length];
            for (int i = 0; i + 2 < values.Length; i += 3)
            {
                for (int axis = 0; axis < 3; axis++)
                {
                    result[i + axis] = (withOrigin ? transform.Origin[axis] : 0.0)
                        + values[i] * transform.BasisX[axis]
                        + values[i + 1] * transform.BasisY[axis]
                        + values[i + 2] * transform.BasisZ[axis];
                }
            }
            return result;
        }

        /// <summary>
        /// The shape parameters of a bar: the length of each straight segment between consecutive
        /// points, keyed A, B, C and so on in point order.
        /// </summary>
        public static SortedList<string, double> SegmentLengths(double[] points)
        {
            SortedList<string, double> result = new SortedList<string, double>();
            if (points == null)
                return result;
            int count = points.Length / 3;
            for (int i = 0; i + 1 < count; i++)
            {
                double dx = points[3 * (i + 1)] - points[3 * i];
                double dy = points[3 * (i + 1) + 1] - points[3 * i + 1];
                double dz = points[3 * (i + 1) + 2] - points[3 * i + 2];
                result.Add(SegmentName(i), System.Math.Sqrt(dx * dx + dy * dy + dz * dz));
            }
            return result;
        }

        private static string SegmentName(int index)
        {
            string name = "";
            do
            {
                name = (char)('A' + index % 26) + name;
                index = index / 26 - 1;
            }
            while (index >= 0);
            return name;
        }
    }
}

/*
 * Stores and reshapes the computed rebar data for the shape wrappers. WriteBar/ReadBar and
 * WritePlacement/ReadPlacement turn a BarHookData or a RebarPlacement into a flat binary record
 * and back. Every double array inside a record goes through WriteArray/ReadArray. DetailInfo
 * writes its local system and placement with these helpers, moves its outline with TransformPoints
 * and gets its shape parameters from SegmentLengths. Each writer and its reader are a matched
 * pair: the stream holds no field names or version tag, so their field order and types must change
 * together.
 */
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
        /// <summary>
        /// Writes an Int32 length prefix and then each value as an 8-byte double. For example,
        /// [1.5, 2.0] becomes 2, 1.5, 2.0, which is 20 bytes. A null array writes only the 4-byte
        /// -1.
        /// </summary>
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

        /// <summary>
        /// ReadArray must be the exact mirror of WriteArray. A negative count gives null and a
        /// count of zero gives an empty array, so null and empty arrays stay distinct after a round
        /// trip.
        /// </summary>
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

        /// <summary>
        /// The order of the writes is the record layout that ReadBar expects. Inserting, removing
        /// or retyping one write shifts every later value, and the reader then misreads the rest of
        /// the record. Strings are written as "" when null because BinaryWriter.Write(string)
        /// throws on null, so a null string reads back as "". Arrays keep null through WriteArray.
        /// </summary>
        public static void WriteBar(BinaryWriter writer, BarHookData data)
        {
            WriteArray(writer, data.BarPoints);
            writer.Write(data.Diameter);
            writer.Write(data.Material ?? "");
            writer.Write(data.ShapeDiameter);
            writer.Write(data.BarRecordIndex);
            writer.Write(data.RecordIndex);
            WriteArray(writer, data.Directions);
            writer.Write(data.SteelGrade ?? "");
            writer.Write(data.ShapeEndHookAngle);
            writer.Write(data.ShapeStartHookAngle);
            writer.Write(data.HookTypeIndex);
            WriteArray(writer, data.Normal);
            writer.Write(data.ShapeEndHookLength);
            writer.Write(data.ShapeStartHookLength);
            writer.Write(data.Alpha);
            writer.Write(data.Beta);
            writer.Write(data.PointCount);
            writer.Write(data.BarIndex);
            writer.Write(data.EndHook);
            writer.Write(data.EndHookLength);
            writer.Write(data.Grade);
            writer.Write(data.ShapeBendDiameter);
            writer.Write(data.StartHook);
            writer.Write(data.StartHookLength);
            writer.Write(data.Steel ?? "");
            writer.Write(data.BendDiameter);
            writer.Write(data.EndHookAngle);
            writer.Write(data.Cover);
            writer.Write(data.HookBendDiameter);
            writer.Write(data.ShapeHookBendDiameter);
            WriteArray(writer, data.EndHookDirection);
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
            WriteArray(writer, data.StartHookDirection);
            writer.Write(data.ShapeName ?? "");
        }

        /// <summary>
        /// ReadBar reads in the same order as WriteBar. Each Read call fixes the size expected from
        /// the writer: for example, ShapeEndHookAngle is read as a 4-byte Int32, so the written
        /// field must be an int. A stream that ends inside a record throws EndOfStreamException to
        /// the caller.
        /// </summary>
        public static BarHookData ReadBar(BinaryReader reader)
        {
            BarHookData data = new BarHookData();
            data.BarPoints = ReadArray(reader);
            data.Diameter = reader.ReadDouble();
            data.Material = reader.ReadString();
            data.ShapeDiameter = reader.ReadDouble();
            data.BarRecordIndex = reader.ReadInt32();
            data.RecordIndex = reader.ReadInt32();
            data.Directions = ReadArray(reader);
            data.SteelGrade = reader.ReadString();
            data.ShapeEndHookAngle = reader.ReadInt32();
            data.ShapeStartHookAngle = reader.ReadInt32();
            data.HookTypeIndex = reader.ReadInt32();
            data.Normal = ReadArray(reader);
            data.ShapeEndHookLength = reader.ReadDouble();
            data.ShapeStartHookLength = reader.ReadDouble();
            data.Alpha = reader.ReadDouble();
            data.Beta = reader.ReadDouble();
            data.PointCount = reader.ReadInt32();
            data.BarIndex = reader.ReadInt32();
            data.EndHook = reader.ReadInt32();
            data.EndHookLength = reader.ReadDouble();
            data.Grade = reader.ReadDouble();
            data.ShapeBendDiameter = reader.ReadDouble();
            data.StartHook = reader.ReadInt32();
            data.StartHookLength = reader.ReadDouble();
            data.Steel = reader.ReadString();
            data.BendDiameter = reader.ReadDouble();
            data.EndHookAngle = reader.ReadInt32();
            data.Cover = reader.ReadDouble();
            data.HookBendDiameter = reader.ReadDouble();
            data.ShapeHookBendDiameter = reader.ReadDouble();
            data.EndHookDirection = ReadArray(reader);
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
            data.StartHookDirection = ReadArray(reader);
            data.ShapeName = reader.ReadString();
            return data;
        }

        /// <summary>
        /// The placement layout is its own order, different from WriteBar's. A placement record and
        /// a bar record cannot be read with each other's reader. Closed is written as a one-byte
        /// bool.
        /// </summary>
        public static void WritePlacement(BinaryWriter writer, RebarPlacement data)
        {
            WriteArray(writer, data.Points);
            writer.Write(data.BarDiameter);
            WriteArray(writer, data.DistributionDirection);
            writer.Write(data.ShapeDiameter);
            WriteArray(writer, data.Normal);
            writer.Write(data.ShapeEndHookAngle);
            writer.Write(data.ShapeStartHookAngle);
            writer.Write(data.ShapeEndHookLength);
            writer.Write(data.BarRecordIndex);
            writer.Write(data.ShapeStartHookLength);
            writer.Write(data.Diameter);
            writer.Write(data.SteelGrade ?? "");
            writer.Write(data.Steel ?? "");
            WriteArray(writer, data.HookVector);
            writer.Write(data.EndHookLength);
            WriteArray(writer, data.OutlinePoints);
            writer.Write(data.RecordIndex);
            writer.Write(data.StartHookLength);
            writer.Write(data.HookTypeIndex);
            writer.Write(data.ShapeBendDiameter);
            writer.Write(data.ShapeHookBendDiameter);
            WriteArray(writer, data.Direction);
            writer.Write(data.PointCount);
            writer.Write(data.BendDiameter);
            writer.Write(data.EndHook);
            writer.Write(data.EndHookAngle);
            writer.Write(data.Grade);
            writer.Write(data.HookBendDiameter);
            writer.Write(data.StartHook);
            writer.Write(data.StartHookAngle);
            writer.Write(data.BarIndex);
            writer.Write(data.EndDirection);
            writer.Write(data.Cover);
            writer.Write(data.StartDirection);
            writer.Write(data.BarId);
            writer.Write(data.EndAngle);
            writer.Write(data.mxwHl4KSY);
            writer.Write(data.Name ?? "");
            writer.Write(data.Closed);
            writer.Write(data.StartAngle);
            writer.Write(data.SteelName ?? "");
            writer.Write(data.ShapeName ?? "");
        }

        /// <summary>
        /// ReadPlacement mirrors WritePlacement line for line. A new field must go in the same
        /// position in both methods, with a Read call of the written type.
        /// </summary>
        public static RebarPlacement ReadPlacement(BinaryReader reader)
        {
            RebarPlacement data = new RebarPlacement();
            data.Points = ReadArray(reader);
            data.BarDiameter = reader.ReadDouble();
            data.DistributionDirection = ReadArray(reader);
            data.ShapeDiameter = reader.ReadDouble();
            data.Normal = ReadArray(reader);
            data.ShapeEndHookAngle = reader.ReadInt32();
            data.ShapeStartHookAngle = reader.ReadInt32();
            data.ShapeEndHookLength = reader.ReadDouble();
            data.BarRecordIndex = reader.ReadInt32();
            data.ShapeStartHookLength = reader.ReadDouble();
            data.Diameter = reader.ReadDouble();
            data.SteelGrade = reader.ReadString();
            data.Steel = reader.ReadString();
            data.HookVector = ReadArray(reader);
            data.EndHookLength = reader.ReadDouble();
            data.OutlinePoints = ReadArray(reader);
            data.RecordIndex = reader.ReadInt32();
            data.StartHookLength = reader.ReadDouble();
            data.HookTypeIndex = reader.ReadInt32();
            data.ShapeBendDiameter = reader.ReadDouble();
            data.ShapeHookBendDiameter = reader.ReadDouble();
            data.Direction = ReadArray(reader);
            data.PointCount = reader.ReadInt32();
            data.BendDiameter = reader.ReadDouble();
            data.EndHook = reader.ReadInt32();
            data.EndHookAngle = reader.ReadInt32();
            data.Grade = reader.ReadDouble();
            data.HookBendDiameter = reader.ReadDouble();
            data.StartHook = reader.ReadInt32();
            data.StartHookAngle = reader.ReadInt32();
            data.BarIndex = reader.ReadInt32();
            data.EndDirection = reader.ReadInt32();
            data.Cover = reader.ReadDouble();
            data.StartDirection = reader.ReadInt32();
            data.BarId = reader.ReadInt32();
            data.EndAngle = reader.ReadInt32();
            data.mxwHl4KSY = reader.ReadInt32();
            data.Name = reader.ReadString();
            data.Closed = reader.ReadBoolean();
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

        /// <summary>
        /// Returns a new array of the same length and leaves the input unchanged. A null array or a
        /// null transform returns the input reference as it is. The loop only handles whole
        /// triples, so one or two trailing values beyond the last full triple stay 0.0 in the
        /// result. With withOrigin false the origin is dropped, so a direction is turned and scaled
        /// but not shifted.
        /// </summary>
        private static double[] Transform(double[] values, TransformDbl transform, bool withOrigin)
        {
            if (values == null || transform == null)
                return values;
            double[] result = new double[values.Length];
            for (int i = 0; i + 2 < values.Length; i += 3)
            {
                for (int axis = 0; axis < 3; axis++)
                {
                    // Worked case with origin (10,0,0), BasisX (0,1,0), BasisY (-1,0,0) and BasisZ
                    // (0,0,1). The point (1,2,0) maps to x = 10 + 1·0 + 2·(−1) = 8, y = 0 + 1·1 +
                    // 2·0 = 1 and z = 0, which gives (8,1,0).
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
            // A null input returns an empty list, not null, so callers can enumerate the result
            // without a check.
            SortedList<string, double> result = new SortedList<string, double>();
            if (points == null)
                return result;
            // Integer division drops any trailing one or two values. n whole points give n−1
            // segments, and fewer than two points give an empty list. For example, (0,0,0),
            // (3,4,0), (3,4,12) gives A = 5 and B = 12.
            int count = points.Length / 3;
            for (int i = 0; i + 1 < count; i++)
            {
                double dx = points[3 * (i + 1)] - points[3 * i];
                double dy = points[3 * (i + 1) + 1] - points[3 * i + 1];
                double dz = points[3 * (i + 1) + 2] - points[3 * i + 2];
                // Add cannot meet a duplicate key because SegmentName gives each index its own
                // name. The list orders keys as strings, so past 26 segments "AA" sorts between
                // "A" and "B" rather than after "Z".
                result.Add(SegmentName(i), System.Math.Sqrt(dx * dx + dy * dy + dz * dz));
            }
            return result;
        }

        /// <summary>
        /// Converts a zero-based index to letters in bijective base 26: 0 → A, 25 → Z, 26 → AA, 27
        /// → AB. The letters are built from the last one backwards.
        /// </summary>
        private static string SegmentName(int index)
        {
            string name = "";
            do
            {
                name = (char)('A' + index % 26) + name;
                // The −1 makes the digits run from A to Z without a zero digit. For 26: 26 % 26 =
                // 0 gives 'A' and index becomes 0. The next pass prepends 'A' and index becomes
                // −1, which ends the loop with "AA".
                index = index / 26 - 1;
            }
            while (index >= 0);
            return name;
        }
    }
}

using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

using Autodesk.REX.Common;
using REX.Common;
using Rcad.Common;
using Rcad.Common.Reinforcement;
using REX.Drawing;
using Geometry;

namespace FootingReinforcement
{
    /// <summary>
    /// Builds the detailing host's parameter records from the footing's data: the bar database
    /// records of the bar catalogue, catalogue entries and distribution zones.
    /// </summary>
    internal static class ParamFactory
    {
        /// <summary>
        /// One bar database record per catalogue entry (steel, diameter, bend diameters).
        /// </summary>
        public static RCAD_DB_Bar[] CreateBarDatabase(GeometrySegment[] segments)
        {
            if (segments == null) return new RCAD_DB_Bar[0];
            RCAD_DB_Bar[] result = new RCAD_DB_Bar[segments.Length];
            for (int i = 0; i < segments.Length; i++)
            {
                result[i].Steel = segments[i].Material;
                result[i].Diameter = segments[i].Diameter;
                result[i].DiameterLabel = segments[i].Name;
                result[i].BarBendFormerDiam = segments[i].BendDiameter;
                result[i].StirrupBendFormerDiam = segments[i].BendDiameter;
                result[i].HookBendFormerDiam = segments[i].HookBendDiameter;
            }
            return result;
        }

        /// <summary>
        /// A catalogue entry for a bar of the given steel and size with its two hooks; stirrups
        /// and ties bend on the stirrup former.
        /// </summary>
        public static GeometrySegment CreateSegment(RCADSystem system, string steel, BarBendingShape shape, PolarSegment firstHook, PolarSegment secondHook, bool transverse)
        {
            GeometrySegment segment = new GeometrySegment();
            segment.Material = steel;
            segment.Shape = shape;
            segment.Name = shape == null ? "" : shape.GetName();
            segment.Diameter = shape == null ? 0.0 : shape.GetDiameter();
            segment.BendDiameter = (transverse ? 4.0 : 6.0) * segment.Diameter;
            segment.HookBendDiameter = segment.BendDiameter;
            segment.FirstHook = firstHook;
            segment.SecondHook = secondHook;
            segment.FirstHookAngle = (object)firstHook == null ? 0 : PointConverter.ToDegrees(firstHook.GetAngle());
            segment.SecondHookAngle = (object)secondHook == null ? 0 : PointConverter.ToDegrees(secondHook.GetAngle());
            return segment;
        }

        /// <summary>
        /// The distribution's segments as zones of the detailing host, converted from the unit to
        /// the model unit; the first zone starts at the given offset.
        /// </summary>
        public static RCADDistrZone[] CreateZones(CurveSegment[] segments, RCADSystem system, double offset, EUnit unit, EUnit modelUnit)
        {
            if (segments == null) return new RCADDistrZone[0];
            RCADDistrZone[] zones = new RCADDistrZone[segments.Length];
            double end = offset;
            for (int i = 0; i < segments.Length; i++)
            {
                zones[i].nBar = segments[i].Count;
                zones[i].dSpace = system.Pref.Convert(segments[i].Spacing, unit, modelUnit);
                zones[i].dOffsetBeg = system.Pref.Convert(i == 0 ? offset + segments[i].Offset : segments[i].Offset, unit, modelUnit);
                zones[i].dOffsetEnd = 0.0;
                end += segments[i].Offset + segments[i].Spacing * Math.Max(0, segments[i].Count - 1);
                zones[i].dEnd = system.Pref.Convert(end, unit, modelUnit);
            }
            return zones;
        }

        public static RCADDistrZone[] CreateDistributionZones(CurveSegment[] segments, RCADSystem system, double offset, EUnit unit, EUnit modelUnit)
        {
            return CreateZones(segments, system, offset, unit, modelUnit);
        }
    }

    /// <summary>
    /// The footing's element and drawing in the detailing host.
    /// </summary>
    internal static class RcadFootingHelper
    {
        /// <summary>
        /// Makes the drawing current for the element; nothing to do when the element is not to
        /// be added.
        /// </summary>
        public static bool CreateElement(REXExtension extension, RCADSystem system, bool addElement, string name, string typeText, string caption)
        {
            if (!addElement) return true;
            if (system == null) return false;
            system.Tool.Activate();
            return true;
        }

        /// <summary>
        /// What the drawing shows, from the element's identity and axes.
        /// </summary>
        public static RCADDrawingData CreateDrawingData(RCADSystem system, string name, int count, bool addElement, bool addReinforcement, string axisX, string axisY)
        {
            RCADDrawingData data = new RCADDrawingData();
            data.ElementName = name;
            data.ElementQuantity = count;
            data.AddElem = addElement;
            data.DrawReinforcement = addReinforcement;
            data.AxisHorizontal = axisX;
            data.AxisVertical = axisY;
            return data;
        }

        /// <summary>
        /// Runs the builder; a drawing placed by the program is then shown whole.
        /// </summary>
        public static void Generate(IDrawingBuilder builder, RCADSystem system, bool userPositioning)
        {
            builder.Execute();
            if (!userPositioning) system.Tool.ZoomAll();
        }
    }

    /// <summary>
    /// Where the module keeps its data in the detailing host: beside the drawing, named after the
    /// extension.
    /// </summary>
    internal static class FilePathHelper
    {
        public static string GetDataFilePath(REXExtension extension, RCADSystem system, string extensionName)
        {
            string folder = "";
            try
            {
                string drawing = system.ThisDrawing == null ? "" : Convert.ToString(system.ThisDrawing.FullName);
                folder = string.IsNullOrEmpty(drawing) ? "" : Path.GetDirectoryName(drawing);
            }
            catch (Exception)
            {
                folder = "";
            }
            if (string.IsNullOrEmpty(folder)) folder = Path.GetTempPath();
            return Path.Combine(folder, extensionName + ".rex");
        }
    }

    /// <summary>
    /// Turns a cover distance of the host (in its internal length unit, feet) into base units
    /// (metres).
    /// </summary>
    internal static class CoverDistanceConverter
    {
        private const double MetresPerFoot = 0.3048;

        public static double ConvertLenExtEss2Ss(REXContext context, double value)
        {
            return value * MetresPerFoot;
        }
    }
}

using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Common.Revit.Geometry;

namespace SupportTypes
{
    /// <summary>
    /// Reads how a span joins each support of the beam.
    /// </summary>
    internal interface ISupportConnectReader
    {
        SupportConnectFlags GetSupportConnect(int support);
    }

    /// <summary>
    /// The spans and supports of a concrete beam made of host beams, one per span, in the order the
    /// set holds them: each span is the host beam as the engine reads it, a support is the gap
    /// between one span's end and the next span's start with the parts of both spans inside a
    /// column they stand in; each of the two ends is the column it stands in (a support of no
    /// width without one).
    /// </summary>
    internal class BeamDataProvider : ISupportConnectReader
    {
        private readonly List<REXElement> spans = new List<REXElement>();
        // The command data the spans were read with; collisions are searched in its document.
        private readonly Autodesk.Revit.UI.ExternalCommandData commandData;
        // How far each span's start and end reach past the face of the column each stands in (zero
        // without a column).
        private readonly List<double[]> endDepths = new List<double[]>();
        // Each span's start and end in the model's frame, a span drawn against the line the spans
        // are in order along taken from its end (null without both points).
        private readonly List<XYZ[]> ends = new List<XYZ[]>();

        public BeamDataProvider(Autodesk.Revit.UI.ExternalCommandData commandData, IEnumerable<Element> hosts, XYZ along)
        {
            this.commandData = commandData;
            REXAnalyseElement analyser = new REXAnalyseElement(commandData, true);
            foreach (Element host in hosts)
            {
                REXElement span = analyser.GetElemConcrete(host);
                if (span != null)
                    spans.Add(span);
            }
            // the model's concrete columns, read once for the ends of every span
            List<REXElement> columns = new List<REXElement>();
            foreach (Element element in new FilteredElementCollector(commandData.Application.ActiveUIDocument.Document).OfClass(typeof(FamilyInstance)))
            {
                REXElement column = analyser.GetElemConcrete(element);
                if (column != null && column.typeElement == REXElementType.COLUMN && column.rvtBox != null)
                    columns.Add(column);
            }
            foreach (REXElement span in spans)
            {
                XYZ[] points = span.rvtStartPoint == null || span.rvtEndPoint == null ? null
                    : new[] { span.rvtStartPoint.TransformSinglePt2Global(span.rvtTransform), span.rvtEndPoint.TransformSinglePt2Global(span.rvtTransform) };
                if (points != null && along != null && points[1].SubXYZ(points[0]).DotProduct(along) < 0)
                    points = new[] { points[1], points[0] };
                ends.Add(points);
                endDepths.Add(points == null ? new double[2] : new[] { ReadEndColumn(points[0], points[1], columns), ReadEndColumn(points[1], points[0], columns) });
            }
        }

        /// <summary>
        /// Finds the column, of those given, whose box (in its own frame) holds the end of the beam
        /// and keeps how far the beam reaches into it: from the column's face along the beam's axis
        /// to the end. Of two columns stacked there, the one below, whose top the beam rests on.
        /// </summary>
        private static double ReadEndColumn(XYZ at, XYZ other, List<REXElement> columns)
        {
            const double tolerance = 1e-6;
            XYZ inward = other.SubXYZ(at).UnitVector();
            double result = 0.0, below = double.MinValue;
            foreach (REXElement column in columns)
            {
                XYZArray box = column.rvtBox;
                XYZ p = at.TransformSinglePt2Local(column.rvtTransform);
                XYZ d = inward.TransformVector2Local(column.rvtTransform);
                if (p.X < box[0].X - tolerance || p.X > box[1].X + tolerance || p.Y < box[0].Y - tolerance
                    || p.Y > box[1].Y + tolerance || p.Z < box[0].Z - tolerance || p.Z > box[1].Z + tolerance)
                    continue;
                // From the end along the beam to the face it leaves the column by.
                double depth = double.MaxValue;
                double[] pt = { p.X, p.Y }, dir = { d.X, d.Y }, low = { box[0].X, box[0].Y }, high = { box[1].X, box[1].Y };
                for (int i = 0; i < 2; i++)
                {
                    if (Math.Abs(dir[i]) > 1e-9)
                        depth = Math.Min(depth, ((dir[i] > 0 ? high[i] : low[i]) - pt[i]) / dir[i]);
                }
                if (depth == double.MaxValue || p.Z - box[0].Z <= below)
                    continue;
                result = depth;
                below = p.Z - box[0].Z;
            }
            return result;
        }

        public int GetSpanNumber()
        {
            return spans.Count;
        }

        public int GetSupportNumber()
        {
            return spans.Count + 1;
        }

        /// <summary>
        /// The width of a support: the distance from the end of the span before it to the start of
        /// the span after it, both in the model's frame, and the parts of both inside the column
        /// they stand in; at the two ends of the beam the width along it of the column the end
        /// stands in, twice the part the beam's axis reaches into (the reader halves an end support
        /// back to that part; zero without a column).
        /// </summary>
        public double GetBeamWidth(int support)
        {
            if (support <= 0 || support >= spans.Count)
                return spans.Count == 0 ? 0.0 : support == 0 ? 2.0 * endDepths[0][0] : support == spans.Count ? 2.0 * endDepths[spans.Count - 1][1] : 0.0;
            return endDepths[support - 1][1] + endDepths[support][0]
                + (ends[support - 1] == null || ends[support] == null ? 0.0 : ends[support - 1][1].DistanceTo(ends[support][0]));
        }

        /// <summary>
        /// The clear length of a span: its host beam's length less the part of it inside the
        /// column at either end of it.
        /// </summary>
        public double GetSpaceSupport(int span)
        {
            return spans[span].Length - endDepths[span][0] - endDepths[span][1];
        }

        /// <summary>
        /// The axis length of a span: its clear length and half of each support beside it, an end
        /// support taken as the reader keeps it, the part of the column the beam reaches into (the
        /// reader's own span formula for merged spans takes the same).
        /// </summary>
        public double GetSpan(int span)
        {
            double left = span == 0 ? endDepths[0][0] : GetBeamWidth(span);
            double right = span == spans.Count - 1 ? endDepths[span][1] : GetBeamWidth(span + 1);
            return GetSpaceSupport(span) + (left + right) / 2.0;
        }

        /// <summary>
        /// A support of some width carries the spans; spans that touch and an end without a column
        /// carry none.
        /// </summary>
        public SupportConnectFlags GetSupportConnect(int support)
        {
            return GetBeamWidth(support) > 0.0 ? SupportConnectFlags.SpanSupport : SupportConnectFlags.None;
        }

        /// <summary>
        /// The floors and walls of the document whose boxes meet the box of the span (from 1), as
        /// the engine reads them; null without such a span.
        /// </summary>
        public List<REXElement> GetElementsFromCollision(int span)
        {
            if (span < 1 || span > spans.Count || spans[span - 1].rvtBox == null)
                return null;
            XYZArray box = spans[span - 1].rvtBox;
            Document document = commandData.Application.ActiveUIDocument.Document;
            REXAnalyseElement analyser = new REXAnalyseElement(commandData, true);
            List<REXElement> result = new List<REXElement>();
            foreach (Type type in new[] { typeof(Floor), typeof(Wall) })
            {
                foreach (Element element in new FilteredElementCollector(document).OfClass(type))
                {
                    REXElement other = analyser.GetElem(element);
                    if (other != null && other.rvtBox != null && BoxesMeet(box, other.rvtBox))
                        result.Add(other);
                }
            }
            return result;
        }

        private static bool BoxesMeet(XYZArray a, XYZArray b)
        {
            const double tolerance = 1e-6;
            return a[0].X <= b[1].X + tolerance && b[0].X <= a[1].X + tolerance
                && a[0].Y <= b[1].Y + tolerance && b[0].Y <= a[1].Y + tolerance
                && a[0].Z <= b[1].Z + tolerance && b[0].Z <= a[1].Z + tolerance;
        }
    }
}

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
    /// between one span's end and the next span's start (the two ends are supports of no width).
    /// </summary>
    internal class BeamDataProvider : ISupportConnectReader
    {
        private readonly List<REXElement> spans = new List<REXElement>();
        // The command data the spans were read with; collisions are searched in its document.
        private readonly Autodesk.Revit.UI.ExternalCommandData commandData;

        public BeamDataProvider(Autodesk.Revit.UI.ExternalCommandData commandData, IEnumerable<Element> hosts)
        {
            this.commandData = commandData;
            REXAnalyseElement analyser = new REXAnalyseElement(commandData, true);
            foreach (Element host in hosts)
            {
                REXElement span = analyser.GetElemConcrete(host);
                if (span != null)
                    spans.Add(span);
            }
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
        /// the span after it, both taken from their beam's frame into the model's; zero at the two
        /// ends of the beam.
        /// </summary>
        public double GetBeamWidth(int support)
        {
            if (support <= 0 || support >= spans.Count)
                return 0.0;
            XYZ end = spans[support - 1].rvtEndPoint;
            XYZ start = spans[support].rvtStartPoint;
            return end == null || start == null ? 0.0
                : end.TransformSinglePt2Global(spans[support - 1].rvtTransform).DistanceTo(start.TransformSinglePt2Global(spans[support].rvtTransform));
        }

        /// <summary>
        /// The clear length of a span (its host beam's length).
        /// </summary>
        public double GetSpaceSupport(int span)
        {
            return spans[span].Length;
        }

        /// <summary>
        /// The axis length of a span: its clear length and half of each support beside it.
        /// </summary>
        public double GetSpan(int span)
        {
            return GetSpaceSupport(span) + (GetBeamWidth(span) + GetBeamWidth(span + 1)) / 2.0;
        }

        /// <summary>
        /// A support of some width carries the spans; the two ends and spans that touch carry none.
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

using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace HostSets
{
    /// <summary>
    /// The beams of the BIM host the handler works on: the selected beam elements in their order
    /// along the first selected one's line, each at most once, and the errors found while reading them.
    /// </summary>
    internal partial class BeamSourceService
    {
        private readonly REX.Common.REXExtension extension;
        private readonly SourceModes.RebarSourceMode mode;
        private readonly List<Element> elements = new List<Element>();
        // The line of the first beam selected, which the set keeps its beams in order along.
        private XYZ along;
        private readonly List<BeamReinforcement.ErrorItem> errors = new List<BeamReinforcement.ErrorItem>();
        private readonly List<BeamReinforcement.ErrorItem> noAnalyticalErrors = new List<BeamReinforcement.ErrorItem>();
        private readonly ProgressTracking.ProgressTracker progressTracker = new ProgressTracking.ProgressTracker();

        public BeamSourceService(REX.Common.REXExtension extension, SourceModes.RebarSourceMode mode)
        {
            this.extension = extension;
            this.mode = mode;
        }

        public void AddElement(Element element)
        {
            if (element != null && !elements.Contains(element))
                elements.Insert(ChainIndex(element), element);
        }

        /// <summary>
        /// Where a beam goes in the set: before the first held beam whose middle lies further along
        /// the line of the first selected beam, so beams meeting end to end are spans in their order
        /// along it whatever order they were selected in; last for an element without a line.
        /// </summary>
        private int ChainIndex(Element element)
        {
            LocationCurve location = element.Location as LocationCurve;
            if (location != null && elements.Count == 0)
                along = location.Curve.get_EndPoint(1) - location.Curve.get_EndPoint(0);
            if (location == null || elements.Count == 0 || along == null)
                return elements.Count;
            double at = (location.Curve.get_EndPoint(0) + location.Curve.get_EndPoint(1)).DotProduct(along);
            for (int i = 0; i < elements.Count; i++)
            {
                LocationCurve other = elements[i].Location as LocationCurve;
                if (other != null && (other.Curve.get_EndPoint(0) + other.Curve.get_EndPoint(1)).DotProduct(along) > at)
                    return i;
            }
            return elements.Count;
        }

        public void Add(FamilyInstance instance)
        {
            AddElement(instance);
        }

        public int GetCount()
        {
            return elements.Count;
        }

        public Element GetElement(int index)
        {
            return elements[index];
        }

        /// <summary>
        /// The first beam, or null when none is held.
        /// </summary>
        public Element GetFirstElement()
        {
            return elements.Count > 0 ? elements[0] : null;
        }

        /// <summary>
        /// Drops the beams and the errors found for them.
        /// </summary>
        public void Clear()
        {
            elements.Clear();
            errors.Clear();
            noAnalyticalErrors.Clear();
            hostElement = null;
        }

        public void Reset()
        {
            Clear();
        }

        public List<BeamReinforcement.ErrorItem> GetErrors()
        {
            return errors;
        }

        /// <summary>
        /// Errors for beams that have no analytical model.
        /// </summary>
        public List<BeamReinforcement.ErrorItem> GetNoAnalyticalErrors()
        {
            return noAnalyticalErrors;
        }

        public ProgressTracking.ProgressTracker GetProgressTracker()
        {
            return progressTracker;
        }
    }
}

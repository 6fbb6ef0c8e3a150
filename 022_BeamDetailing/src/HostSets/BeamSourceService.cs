using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace HostSets
{
    /// <summary>
    /// The beams of the BIM host the handler works on: the selected beam elements in selection
    /// order, each at most once, and the errors found while reading them. ERPAzigK8m and
    /// ispStMuOT are the names the generation code uses for GetCount and GetElement;
    /// xdQAH0pTv is its name for Clear.
    /// </summary>
    internal partial class BeamSourceService
    {
        private readonly REX.Common.REXExtension extension;
        private readonly SourceModes.RebarSourceMode mode;
        private readonly List<Element> elements = new List<Element>();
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
                elements.Add(element);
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

        public int ERPAzigK8m()
        {
            return GetCount();
        }

        public Element ispStMuOT(int index)
        {
            return GetElement(index);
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

        public void xdQAH0pTv()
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

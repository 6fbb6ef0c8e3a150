using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;

namespace ShapeSources
{
    /// <summary>
    /// The mounting parts placed on the beam in the host document: the beams they go on (the
    /// attached beam set), the family symbols found for them and the instances placed, the
    /// names of host elements and the offsets of the beam's faces. The beam counterpart of the
    /// column module's mounting part placer.
    /// </summary>
    internal class ModelDocumentContext
    {
        private const double FeetInMetres = 0.3048;

        private readonly REX.Common.REXExtension extension;
        private readonly List<Element> placedElements = new List<Element>();
        private readonly FamilyCache.FamilySymbolCache symbolCache = new FamilyCache.FamilySymbolCache();
        private HostSets.BeamSourceService source;

        public ModelDocumentContext(REX.Common.REXExtension extension)
        {
            this.extension = extension;
        }

        /// <summary>
        /// The beams the mounting parts go on.
        /// </summary>
        public void AttachSource(HostSets.BeamSourceService beams)
        {
            source = beams;
        }

        public HostSets.BeamSourceService GetSource()
        {
            return source;
        }

        /// <summary>
        /// Forgets the instances placed and the symbols found.
        /// </summary>
        public void ResetCache()
        {
            placedElements.Clear();
            symbolCache.Clear();
        }

        public FamilyCache.FamilySymbolCache GetSymbolCache()
        {
            return symbolCache;
        }

        /// <summary>
        /// The instances placed since the last reset (a live, read-only view).
        /// </summary>
        public ReadOnlyCollection<Element> GetPlacedElements()
        {
            return new ReadOnlyCollection<Element>(placedElements);
        }

        /// <summary>
        /// The name of the host element with the id; empty when there is none.
        /// </summary>
        public string GetElementName(int elementId)
        {
            Element element = extension.Revit.CommandData().Application.ActiveUIDocument.Document.get_Element(new ElementId(elementId));
            return element == null ? string.Empty : element.Name;
        }

        /// <summary>
        /// Half the extents of the beam's face of the type along its two in-plane axes, in
        /// metres (third slot 0); all 0 without a beam, faces or such a face.
        /// </summary>
        public double[] GetFaceOffsets(REXFaceType faceType)
        {
            double[] xyz = new double[3];
            REXElement beam = source == null ? null : source.GetHostElement();
            if (beam == null || beam.faces == null)
                return xyz;
            PatternFace target = null;
            foreach (PatternFace face in beam.faces)
            {
                if (face.FaceType == faceType)
                {
                    target = face;
                    break;
                }
            }
            if (target == null)
                return xyz;
            XYZ origin = target.BoundaryBox.get_Item(0);
            XYZ extent = target.BoundaryBox.get_Item(1);
            double[] o = { origin.X, origin.Y, origin.Z };
            double[] e = { extent.X, extent.Y, extent.Z };
            double[] n = { target.Normal.X, target.Normal.Y, target.Normal.Z };
            int match = 0;
            for (int i = 0; i < 3 && match < 3; i++)
            {
                if (REXGeomUtilityBase.IsZero(n[i]))
                {
                    xyz[match] = 0.5 * (e[i] - o[i]) * FeetInMetres;
                    match++;
                }
            }
            return xyz;
        }
    }
}

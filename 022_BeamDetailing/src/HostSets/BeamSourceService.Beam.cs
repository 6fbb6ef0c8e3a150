using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Common.Revit.Geometry;
using CoverTypes;
using SupportTypes;

namespace HostSets
{
    /// <summary>
    /// The beam the set makes (its spans and supports), what the bar settings show of it (material,
    /// quantity, grade, arrangement, spacing and direction), its work areas and loaded beams, and the
    /// cover types written to its host beams.
    /// </summary>
    internal partial class BeamSourceService
    {
        private const double CoverTolerance = 1e-6;
        private readonly List<REXElement> loadedBeams = new List<REXElement>();

        /// <summary>
        /// The concrete beam the collected host beams make, one span per host beam.
        /// </summary>
        public BeamDataProvider GetRcBeam()
        {
            return new BeamDataProvider(extension.Revit.CommandData(), elements, along);
        }

        /// <summary>
        /// The name of the material the first beam's material parameter names; an empty string
        /// without one.
        /// </summary>
        public string GetMaterial()
        {
            Element first = GetFirstElement();
            if (first == null)
                return "";
            foreach (Parameter parameter in first.Parameters)
            {
                if (parameter.Definition.ParameterType == ParameterType.Material && parameter.StorageType == StorageType.ElementId)
                {
                    Element material = ActiveDocument.get_Element(parameter.AsElementId());
                    if (material != null)
                        return material.Name;
                }
            }
            return "";
        }

        /// <summary>
        /// The number of host beams, as text.
        /// </summary>
        public string GetQuantity()
        {
            return GetCount().ToString();
        }

        /// <summary>
        /// The kind of concrete of the first beam (cast in place or precast); empty without a beam.
        /// </summary>
        public string GetGrade()
        {
            FamilyInstance first = GetFirstElement() as FamilyInstance;
            return first == null ? "" : first.StructuralMaterialType.ToString();
        }

        /// <summary>
        /// Whether the set holds a beam.
        /// </summary>
        public bool IsEnabled()
        {
            return GetCount() > 0;
        }

        /// <summary>
        /// The type of the first beam (its family symbol's name); empty without a beam.
        /// </summary>
        public string GetArrangement()
        {
            FamilyInstance first = GetFirstElement() as FamilyInstance;
            return first == null || first.Symbol == null ? "" : first.Symbol.Name;
        }

        /// <summary>
        /// The mean span of the beam: its length over its span count; zero without a span.
        /// </summary>
        public double GetSpacing()
        {
            int spans = GetSpanNumber();
            return spans == 0 ? 0.0 : GetLength() / spans;
        }

        /// <summary>
        /// The direction of the first beam in plan: the angle of its axis from the X axis, in
        /// radians; zero without a beam.
        /// </summary>
        public double GetAngle()
        {
            REXElement beam = GetHostElement();
            if (beam == null || beam.rvtStartPoint == null || beam.rvtEndPoint == null)
                return 0.0;
            return Math.Atan2(beam.rvtEndPoint.Y - beam.rvtStartPoint.Y, beam.rvtEndPoint.X - beam.rvtStartPoint.X);
        }

        /// <summary>
        /// How many times each bar is generated: once for each host beam.
        /// </summary>
        public int GetMultiplier()
        {
            return Math.Max(1, GetCount());
        }

        /// <summary>
        /// The collected elements that are not beams (the floors and walls the bars are laid in).
        /// </summary>
        public List<Element> GetWorkAreas()
        {
            List<Element> result = new List<Element>();
            foreach (Element element in elements)
            {
                FamilyInstance instance = element as FamilyInstance;
                if (instance == null || instance.StructuralType != StructuralType.Beam)
                    result.Add(element);
            }
            return result;
        }

        /// <summary>
        /// Reads the host element at the index through the engine and keeps it with the loaded
        /// beams; an element already loaded is read once.
        /// </summary>
        public void LoadBar(int index, ProgressTracking.ProgressTracker tracker)
        {
            Element element = GetElement(index);
            foreach (REXElement loaded in loadedBeams)
            {
                if (loaded.familyInst == element)
                    return;
            }
            REXElement beam = new REXAnalyseElement(extension.Revit.CommandData(), true).GetElemConcrete(element);
            if (beam != null)
                loadedBeams.Add(beam);
        }

        /// <summary>
        /// Writes the cover types to every host beam: the bottom (also the other faces), top,
        /// exterior, interior and end covers. A null cover leaves that face as it is.
        /// </summary>
        public bool SetCoverTypes(CoverTypeInfo bottom, CoverTypeInfo top, CoverTypeInfo exterior, CoverTypeInfo interior, CoverTypeInfo ends)
        {
            RebarCoverType bottomType = FindOrCreateCoverType(bottom);
            RebarCoverType topType = FindOrCreateCoverType(top);
            RebarCoverType exteriorType = FindOrCreateCoverType(exterior);
            RebarCoverType interiorType = FindOrCreateCoverType(interior);
            RebarCoverType endsType = FindOrCreateCoverType(ends);
            foreach (Element element in elements)
            {
                Helpers.RebarMaterialHelper.SetCoverTypes(element, bottomType, topType, exteriorType, interiorType, endsType);
            }
            return true;
        }

        /// <summary>
        /// The covers read from the analysis program, written to the host beams as cover types.
        /// </summary>
        public bool SetCovers(CoverTypeInfo bottom, CoverTypeInfo top, CoverTypeInfo exterior, CoverTypeInfo interior, CoverTypeInfo ends)
        {
            return SetCoverTypes(bottom, top, exterior, interior, ends);
        }

        /// <summary>
        /// The document's cover type of the cover's distance (of its name too when it has one), or a
        /// copy of the last cover type under the cover's name and distance; null for a null cover or
        /// a document without cover types.
        /// </summary>
        private RebarCoverType FindOrCreateCoverType(CoverTypeInfo cover)
        {
            if (cover == null)
                return null;
            IList<RebarCoverType> coverTypes = GetAllConcreteCoverTypes();
            if (coverTypes.Count == 0)
                return null;
            double distance = Helpers.RebarMaterialHelper.InterfaceSectionChar(extension.ThisContext, cover.Value);
            foreach (RebarCoverType coverType in coverTypes)
            {
                if ((cover.GetName() == "" || coverType.Name.StartsWith(cover.GetName())) && Math.Abs(coverType.CoverDistance - distance) < CoverTolerance)
                    return coverType;
            }
            if (cover.GetName() == "" || distance == 0)
                return null;
            RebarCoverType created = coverTypes[coverTypes.Count - 1].Duplicate(cover.GetName()) as RebarCoverType;
            if (created != null)
                created.CoverDistance = distance;
            return created;
        }
    }
}

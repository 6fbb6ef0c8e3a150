using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Common.Revit.Geometry;
using SourceModes;

namespace HostSets
{
    /// <summary>
    /// The beams of the set as the host gives them: which elements are reinforced concrete beams
    /// (those are collected), their analytical model, their concrete, their spans (one host beam
    /// per span), the host's geometry as the engine reads it and the cover types of the document.
    /// </summary>
    internal partial class BeamSourceService
    {
        private Document ActiveDocument
        {
            get { return extension.Revit.CommandData().Application.ActiveUIDocument.Document; }
        }

        /// <summary>
        /// Whether the element is a concrete beam; such a beam is collected.
        /// </summary>
        public bool IsRCBeam(Element element)
        {
            FamilyInstance instance = element as FamilyInstance;
            if (instance == null || instance.StructuralType != StructuralType.Beam)
                return false;
            if (instance.StructuralMaterialType != StructuralMaterialType.Concrete && instance.StructuralMaterialType != StructuralMaterialType.PrecastConcrete)
                return false;
            AddElement(instance);
            return true;
        }

        /// <summary>
        /// The collected beams that carry an analytical model.
        /// </summary>
        private List<Element> AnalyticalElements()
        {
            List<Element> result = new List<Element>();
            foreach (Element element in elements)
            {
                if (element.GetAnalyticalModel() != null)
                    result.Add(element);
            }
            return result;
        }

        public int CountAnalytical()
        {
            return AnalyticalElements().Count;
        }

        public Element GetAnalytical(int index)
        {
            return AnalyticalElements()[index];
        }

        /// <summary>
        /// Every collected beam carries the analytical model of the source program. With alert,
        /// each beam without one is kept as an error.
        /// </summary>
        public bool Analytical(bool alert, AnalysisSource source)
        {
            bool ok = elements.Count > 0;
            foreach (Element element in elements)
            {
                if (element.GetAnalyticalModel() != null)
                    continue;
                ok = false;
                if (alert)
                    noAnalyticalErrors.Add(new BeamReinforcement.ErrorItem(BeamReinforcement.ErrorKind.ElementSpan, element.Name));
            }
            return ok;
        }

        /// <summary>
        /// The concrete of a beam: the material its material parameter names.
        /// </summary>
        private Material GetConcrete(Element element)
        {
            Parameter p = element.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM);
            return p == null ? null : ActiveDocument.get_Element(p.AsElementId()) as Material;
        }

        private static double Strength(Material material)
        {
            if (material == null)
                return 0.0;
            Parameter p = material.get_Parameter("Concrete Compression");
            return p == null ? 0.0 : p.AsDouble();
        }

        /// <summary>
        /// All beams of the set have the same concrete (the same strength, or the same material).
        /// With alert, a beam of another concrete is kept as an error.
        /// </summary>
        public bool CheckMaterials(bool alert, MaterialCheckMode mode)
        {
            if (elements.Count < 2)
                return true;
            Material first = GetConcrete(elements[0]);
            bool ok = true;
            for (int i = 1; i < elements.Count; i++)
            {
                Material other = GetConcrete(elements[i]);
                bool same = mode == MaterialCheckMode.Strength
                    ? Math.Abs(Strength(first) - Strength(other)) < 1e-9
                    : (first == null ? other == null : other != null && first.Id.IntegerValue == other.Id.IntegerValue);
                if (same)
                    continue;
                ok = false;
                if (alert)
                    errors.Add(new BeamReinforcement.ErrorItem(BeamReinforcement.ErrorKind.GeometryCheck, elements[i].Name));
            }
            return ok;
        }

        /// <summary>
        /// The spans of the beam: one collected host beam per span.
        /// </summary>
        public int GetSpanNumber()
        {
            return elements.Count;
        }

        public Element GetSpanHost(int span)
        {
            return elements[span];
        }

        private REXElement hostElement;

        /// <summary>
        /// Reads the first host beam through the engine (geometry, sections, faces) and keeps it
        /// until the set is cleared; the sections are read from it. A first beam drawn against the
        /// line the set is in order along is read from its end: its frame turned about the vertical
        /// to start there, X along the line.
        /// </summary>
        public void CalculationFCSection()
        {
            Element first = GetFirstElement();
            hostElement = first == null ? null : new REXAnalyseElement(extension.Revit.CommandData(), true).GetElemConcrete(first);
            if (hostElement == null || along == null || hostElement.rvtEndPoint == null || hostElement.rvtTransform.BasisX.DotProduct(along) >= 0)
                return;
            TransformRvt turned = new TransformRvt(hostElement.rvtTransform);
            turned.Origin = hostElement.rvtEndPoint.TransformSinglePt2Global(hostElement.rvtTransform);
            turned.BasisX = turned.BasisX.Negate();
            turned.BasisY = turned.BasisY.Negate();
            hostElement.Set_Transform = turned;
        }

        /// <summary>
        /// The first host beam as the engine reads it, or null; read on first use.
        /// </summary>
        public REXElement GetHostElement()
        {
            if (hostElement == null || hostElement.familyInst != GetFirstElement())
                CalculationFCSection();
            return hostElement;
        }

        /// <summary>
        /// The host beam's section at the cut (its base, top, longitudinal or width section); an
        /// empty section without a beam or for another cut.
        /// </summary>
        public ParamSection GetSection(REXSectionTypeCut cut)
        {
            REXElement beam = GetHostElement();
            if (beam != null)
            {
                switch (cut)
                {
                    case REXSectionTypeCut.BASE: return beam.sectionBase;
                    case REXSectionTypeCut.TOP: return beam.sectionTop;
                    case REXSectionTypeCut.ALONG: return beam.sectionLong;
                    case REXSectionTypeCut.WIDTH: return beam.sectionWidth;
                }
            }
            return new ParamSection();
        }

        /// <summary>
        /// The length of the beam: the sum of the lengths of its spans (host beams).
        /// </summary>
        public double GetLength()
        {
            double length = 0.0;
            REXAnalyseElement analyser = new REXAnalyseElement(extension.Revit.CommandData(), true);
            foreach (Element element in elements)
            {
                REXElement span = element == GetFirstElement() ? GetHostElement() : analyser.GetElemConcrete(element);
                if (span != null)
                    length += span.Length;
            }
            return length;
        }

        /// <summary>
        /// The cover parameter of a concrete element (its "other faces" clear cover), as the column
        /// module reads it.
        /// </summary>
        private const BuiltInParameter ClearCoverOther = (BuiltInParameter)(-1013437);

        /// <summary>
        /// The name of the rebar cover type the element's clear cover parameter names; an empty
        /// string without an element or a cover type.
        /// </summary>
        public string GetCoverTypeName(REXElement element)
        {
            if (element == null || element.familyInst == null)
                return "";
            Parameter p = element.familyInst.get_Parameter(ClearCoverOther);
            RebarCoverType coverType = p == null ? null : ActiveDocument.get_Element(p.AsElementId()) as RebarCoverType;
            return coverType == null ? "" : coverType.Name;
        }

        /// <summary>
        /// The rebar cover types of the document.
        /// </summary>
        public ReadOnlyCollection<RebarCoverType> GetAllConcreteCoverTypes()
        {
            List<RebarCoverType> result = new List<RebarCoverType>();
            foreach (Element element in new FilteredElementCollector(ActiveDocument).OfClass(typeof(RebarCoverType)))
            {
                RebarCoverType cover = element as RebarCoverType;
                if (cover != null)
                    result.Add(cover);
            }
            return result.AsReadOnly();
        }

        #region Section outline

        private const double OutlineTolerance = 1e-6;

        /// <summary>
        /// The indices (from 0) of the lowest and the highest point of a section outline (x, y, z
        /// triples, y upwards); the first such point of each.
        /// </summary>
        public int[] GetVerticalExtremes(double[] contour)
        {
            int low = 0, high = 0;
            for (int i = 1; i < contour.Length / 3; i++)
            {
                if (contour[3 * i + 1] < contour[3 * low + 1] - OutlineTolerance)
                    low = i;
                if (contour[3 * i + 1] > contour[3 * high + 1] + OutlineTolerance)
                    high = i;
            }
            return new int[] { low, high };
        }

        /// <summary>
        /// The indices (from 0) of the two corners of the outline at its lowest level: the one
        /// furthest left, then the one furthest right.
        /// </summary>
        public int[] GetBottomCorners(double[] contour)
        {
            return LevelCorners(contour, GetVerticalExtremes(contour)[0]);
        }

        /// <summary>
        /// The indices (from 0) of the two corners of the outline at its highest level: the one
        /// furthest left, then the one furthest right.
        /// </summary>
        public int[] GetTopCorners(double[] contour)
        {
            return LevelCorners(contour, GetVerticalExtremes(contour)[1]);
        }

        private static int[] LevelCorners(double[] contour, int extreme)
        {
            double level = contour[3 * extreme + 1];
            int left = extreme, right = extreme;
            for (int i = 0; i < contour.Length / 3; i++)
            {
                if (System.Math.Abs(contour[3 * i + 1] - level) > OutlineTolerance)
                    continue;
                if (contour[3 * i] < contour[3 * left])
                    left = i;
                if (contour[3 * i] > contour[3 * right])
                    right = i;
            }
            return new int[] { left, right };
        }

        #endregion
    }
}

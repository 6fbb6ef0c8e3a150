using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;

using REX.Common;
using REX.Common.Revit.Geometry;
using Measurement;

namespace FootingReinforcement
{
    /// <summary>
    /// Which host model the element counter reads its sections from.
    /// </summary>
    internal enum ModelSourceKind
    {
        FLOOR
    }

    /// <summary>
    /// How strictly the selection is checked: HostAlert also records a message for each element
    /// that cannot carry the reinforcement.
    /// </summary>
    internal enum CheckLevel
    {
        Silent,
        HostAlert
    }

    /// <summary>
    /// Keys of the element settings the reinforcement reads (cover type names).
    /// </summary>
    internal enum RebarSettingKey
    {
        BottomCover,
        LateralCover,
        TopCover
    }

    /// <summary>
    /// Settings of one element: cover type names by key.
    /// </summary>
    internal class ElementSettings
    {
        public readonly Dictionary<RebarSettingKey, string> Values = new Dictionary<RebarSettingKey, string>();
    }

    /// <summary>
    /// Strength of the footing's concrete, in the units system it was read in.
    /// </summary>
    internal class ConcreteStrength
    {
        public double Value;
        public bool IsMetric = true;
    }

    /// <summary>
    /// The column (pier) sections of one footing, by index, as the host's section analysis gives
    /// them.
    /// </summary>
    internal class ColumnSectionProvider
    {
        private readonly List<REXElement> sections = new List<REXElement>();

        public void Add(REXElement section)
        {
            sections.Add(section);
        }

        public int Count()
        {
            return sections.Count;
        }

        public REXElement GetSection(int index)
        {
            return index < sections.Count ? sections[index] : null;
        }

        /// <summary>
        /// The section of the given cut of the index-th column; an empty section when there is none.
        /// </summary>
        public ParamSection GetParamSection(int index, REXSectionTypeCut cut)
        {
            REXElement element = GetSection(index);
            ParamSection section = element == null ? null : ElementContext.SectionOf(element, cut);
            return section ?? new ParamSection();
        }
    }

    /// <summary>
    /// The footings the command works on: the selected host elements, their section analysis, the
    /// covers and distances that go with them and the messages of the selection check.
    /// </summary>
    internal class ElementContext
    {
        private readonly REXExtension extension;
        private readonly ModelSourceKind source;
        private readonly List<Element> elements = new List<Element>();
        private readonly List<REXElement> analysed = new List<REXElement>();
        private ColumnSectionProvider columns = new ColumnSectionProvider();
        private readonly List<NamedDistance> distances = new List<NamedDistance>();
        private readonly List<Element> additionalItems = new List<Element>();
        private readonly Dictionary<int, ElementSettings> settingsByIndex = new Dictionary<int, ElementSettings>();
        private readonly ElementSettings settings = new ElementSettings();
        private readonly ConcreteStrength concrete = new ConcreteStrength();
        private readonly List<string> errors = new List<string>();
        private NamedDistance[] covers = new NamedDistance[5];
        private NamedDistance[] jointLengths = new NamedDistance[5];
        private int nextIndex;

        public string LayoutName = "";
        public string BarName = "";
        public string BarLabel = "";
        public double Diameter;
        public bool IsCurved;
        public bool IsHooked;

        public ElementContext(REXExtension Extension, ModelSourceKind kind)
        {
            extension = Extension;
            source = kind;
        }

        internal static ParamSection SectionOf(REXElement element, REXSectionTypeCut cut)
        {
            switch (cut)
            {
                case REXSectionTypeCut.BASE: return element.sectionBase;
                case REXSectionTypeCut.TOP: return element.sectionTop;
                case REXSectionTypeCut.ALONG: return element.sectionLong;
                case REXSectionTypeCut.WIDTH: return element.sectionWidth;
                default: return null;
            }
        }

        /// <summary>
        /// Adds a footing: the element, its section analysis and that of the column standing on it.
        /// </summary>
        public void AddComponent(Element element)
        {
            if (element == null) return;
            elements.Add(element);
            ExternalCommandData commandData = extension.Revit.CommandData();
            // the host's section analysis of the footing; an element it does not recognise keeps no sections
            REXAnalyseElement analyser = new REXAnalyseElement(commandData, true);
            REXElement rexElement = analyser.GetElemConcrete(element) ?? new REXElement(element, commandData);
            analysed.Add(rexElement);
            columns.Add(ColumnOn(rexElement, analyser, commandData.Application.ActiveUIDocument.Document));
        }

        /// <summary>
        /// The section analysis, in the footing's frame, of the first column of the document whose
        /// base lies on the footing (within its plan, between its bottom and its top); null when none.
        /// </summary>
        private static REXElement ColumnOn(REXElement footing, REXAnalyseElement analyser, Document document)
        {
            XYZArray box = footing.rvtBox;
            if (box == null || footing.sectionBase == null) return null;
            // the plan is the base section's in the footing's frame (the box stays unturned where the analysis turns a footing wider than long a quarter turn)
            XYZArray plan = footing.sectionBase.rvtContourFaceCoord.GetBoundaryBox();
            XYZ low = new XYZ(plan.get_Item(0).X, plan.get_Item(0).Y, box.get_Item(0).Z), high = new XYZ(plan.get_Item(1).X, plan.get_Item(1).Y, box.get_Item(1).Z);
            const double eps = 1e-3;
            foreach (Element candidate in REXGeomUtility.FilterElements(document, BuiltInCategory.OST_StructuralColumns))
            {
                REXElement column = analyser.GetElemConcrete(candidate);
                if (column != null) column = analyser.TransformElem(column, footing.rvtTransform);
                if (column == null) continue;
                XYZ b = column.rvtStartPoint.Z <= column.rvtEndPoint.Z ? column.rvtStartPoint : column.rvtEndPoint;
                if (b.X > low.X - eps && b.X < high.X + eps && b.Y > low.Y - eps && b.Y < high.Y + eps && b.Z > low.Z - eps && b.Z < high.Z + eps)
                    return column;
            }
            return null;
        }

        public void Clear()
        {
            elements.Clear();
            analysed.Clear();
            columns = new ColumnSectionProvider();
            distances.Clear();
            additionalItems.Clear();
            errors.Clear();
            nextIndex = 0;
        }

        public int Count() { return elements.Count; }
        public int ElementCount() { return elements.Count; }
        public int GetCount() { return elements.Count; }
        public Element GetElement(int index) { return elements[index]; }

        /// <summary>
        /// The section analysis of the footing of the given index (with its transformation).
        /// </summary>
        public REXElement GetElementAnalysis(int index) { return analysed[index]; }

        /// <summary>
        /// The main footing's section analysis (with its transformation).
        /// </summary>
        public REXElement GetElement() { return GetMainElement(); }

        public int NextIndex()
        {
            return nextIndex++;
        }

        public REXElement GetMainElement()
        {
            return analysed.Count > 0 ? analysed[0] : null;
        }

        public ColumnSectionProvider First() { return columns; }
        public ColumnSectionProvider GetColumnSections() { return columns; }

        /// <summary>
        /// The section of the given cut of the main footing; an empty section when there is none.
        /// </summary>
        public ParamSection GetParamSection(REXSectionTypeCut cut)
        {
            REXElement main = GetMainElement();
            ParamSection section = main == null ? null : SectionOf(main, cut);
            return section ?? new ParamSection();
        }

        /// <summary>
        /// True when footings are selected and each has a base section of the first one's overall
        /// sizes, its height and its column as the first one's (the calculation is the first
        /// footing's, laid on each); with HostAlert a message is kept for each one that differs.
        /// </summary>
        public bool CheckSelection(bool requireSections, CheckLevel level)
        {
            bool ok = elements.Count > 0;
            for (int i = 0; i < analysed.Count; i++)
            {
                if (requireSections && (analysed[i].sectionBase == null || !Sizes(i).SequenceEqual(Sizes(0))))
                {
                    ok = false;
                    if (level == CheckLevel.HostAlert) errors.Add(elements[i].Name);
                }
            }
            return ok;
        }

        /// <summary>The footing's overall sizes and height, and its column's place and sizes in its frame (thousandths of the host's foot).</summary>
        private IEnumerable<double> Sizes(int index)
        {
            REXElement footing = analysed[index], column = columns.GetSection(index);
            ParamSection f = footing.sectionBase ?? new ParamSection(), c = column == null ? null : column.sectionBase;
            double height = footing.rvtBox == null ? 0 : footing.rvtBox.get_Item(1).Z - footing.rvtBox.get_Item(0).Z;
            double[] sizes = { f.Dimens.b, f.Dimens.h, height, column == null ? 0 : column.rvtStartPoint.X, column == null ? 0 : column.rvtStartPoint.Y, c == null ? 0 : c.Dimens.b, c == null ? 0 : c.Dimens.h };
            return sizes.Select(v => Math.Round(v * 1000));
        }

        public string ErrorReport()
        {
            return string.Join("\n", errors.ToArray());
        }

        public List<Element> GetAdditionalItems() { return additionalItems; }
        /// <summary>
        /// The concrete strength of the footings counted.
        /// </summary>
        public ConcreteStrength GetLayoutInfo() { return concrete; }

        /// <summary>
        /// The cover types of the host document.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<RebarCoverType> GetListCoverType()
        {
            List<RebarCoverType> list = new List<RebarCoverType>();
            Document document = extension.Revit.CommandData().Application.ActiveUIDocument.Document;
            foreach (RebarCoverType coverType in document.RebarCoverTypes) list.Add(coverType);
            return list.AsReadOnly();
        }

        public ElementSettings GetSettings() { return settings; }

        public string GetSettingValue(ElementSettings from, RebarSettingKey key)
        {
            string value;
            return from != null && from.Values.TryGetValue(key, out value) ? value : "";
        }

        public void ApplyTo(int index, ElementSettings value)
        {
            settingsByIndex[index] = value;
        }

        /// <summary>
        /// Covers of the bottom, inner and lateral faces, and of the two pier faces when given.
        /// </summary>
        public void SetCovers(NamedDistance bottom, NamedDistance inner, NamedDistance lateral, NamedDistance pierX, NamedDistance pierY)
        {
            covers = new NamedDistance[] { bottom, inner, lateral, pierX, pierY };
        }

        public void SetJointLengths(NamedDistance bottom, NamedDistance inner, NamedDistance lateral, NamedDistance pierX, NamedDistance pierY)
        {
            jointLengths = new NamedDistance[] { bottom, inner, lateral, pierX, pierY };
        }

        public void AddDistance(NamedDistance distance)
        {
            distances.Add(distance);
        }

        /// <summary>
        /// The indexes of the two points of the section (x y z triples) that lie lowest-left and
        /// lowest-right: where the bottom bars start in each direction.
        /// </summary>
        public int[] GetCornerIndices(double[] points)
        {
            int n = points == null ? 0 : points.Length / 3;
            int first = 0, second = 0;
            for (int i = 1; i < n; i++)
            {
                if (points[3 * i] + points[3 * i + 1] < points[3 * first] + points[3 * first + 1]) first = i;
                if (points[3 * i] - points[3 * i + 1] > points[3 * second] - points[3 * second + 1]) second = i;
            }
            return new int[] { first, second };
        }
    }
}

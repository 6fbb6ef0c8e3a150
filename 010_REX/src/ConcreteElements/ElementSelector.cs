/*
 * Collects host elements of one kind from the active Revit document, checks that each has a
 * supported section geometry, and records the neighbouring elements that meet each host, either as
 * section groups or as a spacing layout along the host axis. The kind is the StatusCode given to
 * the constructor, and it picks the acceptance test, the candidate filter, the intersection search
 * and the label source throughout. Callers add hosts with AcceptElement and then call Validate or
 * ValidateWall. Validation refreshes the cached concrete materials and cover types, builds each
 * entry's Analysis and checks that every entry matches the first one. Afterwards ProcessEntry and
 * ApplyConcreteAt write cover types and a concrete material back to the hosts, reusing matching
 * document objects or creating new ones with unique names. Entries, Candidates, Problems and the
 * two caches are shared state that ClearEntries and ClearAll reset.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using Analyses;
using App.Features;
using App.Levels;
using App.Modes;
using App.OptionFlags;
using App.RevitGeometry;
using App.Statuses;
using App.Views;
using CoverModel;
using Diagnostics;
using Helpers;
using Materials;
using Sections;

namespace ConcreteElements
{
    /// <summary>
    /// Holds the selection state for a single element kind. That kind is fixed when the object is
    /// built and is read by every switch below, so one instance serves one kind for its whole life.
    /// </summary>
    internal class ElementSelector : REXExtensionObject
    {
        /// <summary>
        /// Fine tolerance used for equal dimensions, section angles, parameter values and cover
        /// distances; 1e-5 in the units of the values compared.
        /// </summary>
        protected const double Tolerance = 0.00001;
        /// <summary>
        /// Coarser tolerance, ten times Tolerance. It is used for stations along an axis, gaps
        /// between faces, element lengths and section comparisons, so points closer than 0.0001
        /// count as the same place.
        /// </summary>
        protected const double LooseTolerance = 0.0001;

        /// <summary>
        /// Pairs one accepted host with the analysis built for it. AddToField starts Analysis as an
        /// empty set, and validation replaces it with a section set or a spacing layout.
        /// </summary>
        protected class ElementEntry
        {
            public REXElement RexElement = null;
            public ElementSectionSet Analysis = null;
        }

        /// <summary>
        /// Reference entry for CheckFieldInsideField. The first entry checked in a pass is stored
        /// here and every later entry is compared against it. Validate and ValidateWall reset it to
        /// null so each pass picks its own reference.
        /// </summary>
        private ElementEntry systemField;

        /// <summary>
        /// Failures found by the current validation pass, each holding the element name and the
        /// view it failed in. It is cleared at the start of each pass and returned by reference
        /// from GetProblems.
        /// </summary>
        protected List<TypedException> Problems = null;
        /// <summary>
        /// Accepted hosts in the order they were added. Index 0 is the reference for the First
        /// accessors and for the Common and AllSame comparisons.
        /// </summary>
        protected List<ElementEntry> Entries = null;
        /// <summary>
        /// Other document elements that may touch the hosts. CreateRevitElems fills this list, and
        /// CheckColumnOverlapFields scans all of it once for every entry.
        /// </summary>
        protected List<Element> Candidates = null;

        /// <summary>
        /// Cache of the document's concrete materials. It is refilled at each validation and grows
        /// when GetConcreteMaterial creates a material.
        /// </summary>
        protected List<MaterialConcrete> ConcreteMaterials = null;
        /// <summary>
        /// Cache of the document's rebar cover types. It is refilled at each validation and grows
        /// when FindOrCreateCoverType duplicates a type.
        /// </summary>
        protected List<RebarCoverType> CoverTypes = null;

        /// <summary>
        /// Turns Revit elements into REXElement geometry and moves them into a host's frame; used
        /// both when accepting hosts and when reading candidates.
        /// </summary>
        protected REXAnalyseElement Analyser;

        protected Autodesk.Revit.DB.Document RevitDocument;

        /// <summary>
        /// The StatusCode that selects which of the per-kind branches below apply.
        /// </summary>
        protected StatusCode ElementKind;

        protected Autodesk.Revit.UI.ExternalCommandData CommandData;
        protected Autodesk.Revit.Creation.Application CreationApplication;

        /// <summary>
        /// Reads the command data, creation application and active document through the extension.
        /// An active UI document must exist when the object is built. Every list is created here,
        /// so the count and clear methods find them non-null unless something later sets them to
        /// null.
        /// </summary>
        public ElementSelector(REXExtension Extension, StatusCode ElementType)
            : base(Extension)
        {
            ElementKind = ElementType;

            // The command data is kept because later lookups (FindLevel, GetCoverTypeName) go back
            // through it to the active document.
            CommandData = Extension.Revit.CommandData();
            CreationApplication = CommandData.Application.Application.Create;

            RevitDocument = CommandData.Application.ActiveUIDocument.Document;

            ConcreteMaterials = new List<MaterialConcrete>();
            CoverTypes = new List<RebarCoverType>();

            Problems                 = new List<TypedException>();
            Entries                  = new List<ElementEntry>();
            Candidates               = new List<Element>();

            // One analyser serves the whole lifetime of the selector; AddToField and
            // CheckColumnOverlapFields both use it.
            Analyser = new REXAnalyseElement(CommandData, true);
        }

        public StatusCode GetElementKind()
        {
            return ElementKind;
        }
        /// <summary>
        /// Forgets the hosts, their problems and the candidates but keeps the cached materials and
        /// cover types. Use ClearAll to drop those as well.
        /// </summary>
        public void ClearEntries()
        {
            if (Entries != null)
                Entries.Clear();

            if (Problems != null)
                Problems.Clear();

            if (Candidates != null)
                Candidates.Clear();
        }
        /// <summary>
        /// ClearEntries plus both caches. The next validation refills the caches from the document
        /// in any case.
        /// </summary>
        public void ClearAll()
        {
            ClearEntries();

            if (ConcreteMaterials != null)
                ConcreteMaterials.Clear();

            if (CoverTypes != null)
                CoverTypes.Clear();
        }
        /// <summary>
        /// Returns 0 rather than failing when Entries has been set to null.
        /// </summary>
        public int GetEntryCount()
        {
            if (Entries != null)
                return Entries.Count;

            return 0;
        }
        /// <summary>
        /// True only when the element converted to REX geometry and passed the section test for the
        /// current kind. A rejected element leaves Entries unchanged.
        /// </summary>
        public bool AcceptElement(Element elem)
        {
            if (AddToField(elem))
                return true;

            return false;
        }

        /// <summary>
        /// Full validation pass. It refreshes the caches and can rebuild the candidates. It then
        /// builds every entry's Analysis from the candidates that touch it, and finally checks each
        /// entry against the first. It returns false when any step added a problem, and GetProblems
        /// lists them.
        /// </summary>
        public virtual bool Validate(bool replace, LevelFlags apply)
        {

            Problems.Clear();
            // Reset so that the first entry of this pass becomes the comparison reference in
            // CheckFieldInsideField.
            systemField = null;

            // The count is taken once; the overlap loop does not add or remove entries.
            int count = Entries.Count;

            // The caches are refreshed before any other step, so that later FindOrCreateCoverType
            // and GetConcreteMaterial calls see the document's current objects.
            SelectConcreteMaterialsRebarCoverTypeInRevitElems();

            // When replace is false, the Candidates from the previous pass are reused. Before any
            // rebuild the list is empty, so the hosts then get no neighbours and their layouts
            // hold only the two host ends.
            if (replace)
            {
                CreateRevitElems();
            }

            // First loop: every entry's Analysis must be built before the second loop, because
            // CheckFieldInsideField reads the Analysis of both the entry and the reference.
            for (int i = 0; i <= count - 1; i++)
            {
                REXElement fsh = Entries[i].RexElement;
                Element fs = fsh.familyInst;
                // Only the spacing-layout path can return false here, when its layout ends with no
                // spacings. The single-group path always succeeds. A failure is reported against
                // the position view.
                if (!CheckColumnOverlapFields(Entries[i], apply))
                    Problems.Add(new TypedException(fs.Name, ViewKind.Position));
            }

            // Second loop: the first entry becomes the reference, and each later one must match
            // its length, its sections and its analysis. A mismatch is reported against the
            // section view.
            for (int i2 = 0; i2 <= Entries.Count - 1; i2++)
            {
                REXElement fsh2 = Entries[i2].RexElement;
                Element fs2 = fsh2.familyInst;
                if (!CheckFieldInsideField(Entries[i2]))
                    Problems.Add(new TypedException(fs2.Name, ViewKind.Section));
            }
            if (Problems.Count > 0)
                return false;

            return true;
        }
        /// <summary>
        /// Variant for an advanced wall. The neighbours are the wall's openings rather than
        /// document candidates. Each entry gets one group per opening that overlaps its long
        /// section, and then the same comparison with the first entry runs. The overlap step adds
        /// no problems, so only a mismatch makes this return false.
        /// </summary>
        public virtual bool ValidateWall(REXWallAdvanced wall)
        {
            Problems.Clear();
            systemField = null;

            int count = Entries.Count;

            // The caches are refreshed here too, although this pass itself only compares geometry.
            SelectConcreteMaterialsRebarCoverTypeInRevitElems();

            for (int i = 0; i <= count - 1; i++)
            {
                // The openings replace whatever Analysis the entry held before.
                CheckColumnOverlapWallAdv(Entries[i], wall);
            }

            // This loop uses the same count as the first, so both loops cover the same entries.
            for (int i2 = 0; i2 <= count - 1; i2++)
            {
                REXElement fsh2 = Entries[i2].RexElement;
                Element fs2 = fsh2.familyInst;
                if (!CheckFieldInsideField(Entries[i2]))
                    Problems.Add(new TypedException(fs2.Name, ViewKind.Section));
            }
            if (Problems.Count > 0)
                return false;

            return true;
        }
        /// <summary>
        /// Applies the five cover distances to every entry in order. The result of each entry is
        /// not collected, so the return value is true whatever the entries returned.
        /// </summary>
        public bool ProcessAll(CoverDistance cover1, CoverDistance cover2, CoverDistance cover3, CoverDistance cover4, CoverDistance cover5)
        {
            for (int i = 0; i < Entries.Count; i++)
            {
                ProcessEntry(i, cover1, cover2, cover3, cover4, cover5);
            }
            return true;
        }
        /// <summary>
        /// An index outside Entries returns false before any cover type is looked up or created.
        /// Otherwise each of the five distances becomes a cover type, either a cached match or a
        /// new duplicate, and all five go to the helper in the same order as the arguments.
        /// </summary>
        public bool ProcessEntry(int index, CoverDistance cover1, CoverDistance cover2, CoverDistance cover3, CoverDistance cover4, CoverDistance cover5)
        {
            if (CheckField(index))
            {
                Element elem = Entries[index].RexElement.familyInst;
                // Each call can add a new type to CoverTypes, so a distance that repeats among the
                // five reuses the type made for the earlier one.
                RebarCoverType coverType1 = FindOrCreateCoverType(cover1);
                RebarCoverType coverType2 = FindOrCreateCoverType(cover2);
                RebarCoverType coverType3 = FindOrCreateCoverType(cover3);
                RebarCoverType coverType4 = FindOrCreateCoverType(cover4);
                RebarCoverType coverType5 = FindOrCreateCoverType(cover5);

                return RebarMaterialHelper.SetCoverTypes(elem, coverType1, coverType2,
                    coverType3, coverType4, coverType5);
            }
            return false;
        }
        /// <summary>
        /// Same as ProcessEntry but for any element, including one not in Entries. A null element
        /// returns false before any cover type is created.
        /// </summary>
        public bool ProcessElement(Element elem, CoverDistance cover1, CoverDistance cover2, CoverDistance cover3, CoverDistance cover4, CoverDistance cover5)
        {
            if (elem != null)
            {
                RebarCoverType coverType1 = FindOrCreateCoverType(cover1);
                RebarCoverType coverType2 = FindOrCreateCoverType(cover2);
                RebarCoverType coverType3 = FindOrCreateCoverType(cover3);
                RebarCoverType coverType4 = FindOrCreateCoverType(cover4);
                RebarCoverType coverType5 = FindOrCreateCoverType(cover5);

                return RebarMaterialHelper.SetCoverTypes(elem, coverType1, coverType2,
                    coverType3, coverType4, coverType5);
            }
            return false;
        }
        /// <summary>
        /// Applies one material to every entry. Each call may find or create the material, and the
        /// result of each entry is not reported.
        /// </summary>
        public bool ApplyConcreteToAll(MaterialData material)
        {
            for (int i = 0; i < Entries.Count; i++)
            {
                ApplyConcreteAt(i, material);
            }
            return true;
        }
        /// <summary>
        /// Returns false for a null material or a bad index. Otherwise GetConcreteMaterial converts
        /// the units on a copy, reuses a cached material whose parameters compare equal, or creates
        /// and caches a new one, and the helper assigns it.
        /// </summary>
        public bool ApplyConcreteAt(int index, MaterialData material)
        {
            if (CheckField(index) && material != null)
            {
                Element elem = Entries[index].RexElement.familyInst;
                MaterialConcrete cMaterial = GetConcreteMaterial(material);

                return RebarMaterialHelper.AssignMaterial(elem, cMaterial);
            }
            return false;
        }

        /// <summary>
        /// Read-only wrappers over the live caches. Because they wrap the same list, they also show
        /// types added later.
        /// </summary>
        public ReadOnlyCollection<RebarCoverType> GetCoverTypes()
        {
            return new ReadOnlyCollection<RebarCoverType>(CoverTypes);
        }
        public ReadOnlyCollection<MaterialConcrete> GetConcreteMaterials()
        {
            return new ReadOnlyCollection<MaterialConcrete>(ConcreteMaterials);
        }
        /// <summary>
        /// The live list is returned, so the next validation or ClearEntries empties what the
        /// caller holds.
        /// </summary>
        public List<TypedException> GetProblems()
        {
            return Problems;
        }
        /// <summary>
        /// Every First accessor delegates to index 0. With no entries it gives the null, zero,
        /// empty or default value of the indexed version.
        /// </summary>
        public REXElement GetFirstEntryElement()
        {
            return GetEntryElement(0);
        }
        /// <summary>
        /// Returns null for an index outside Entries, as CheckField decides.
        /// </summary>
        public REXElement GetEntryElement(int indx)
        {
            if (CheckField(indx))
            {
                return Entries[indx].RexElement;
            }
            return null;
        }
        public ElementSectionSet GetFirstAnalysis()
        {
            return GetEntryAnalysis(0);
        }
        /// <summary>
        /// Before validation this is the empty set created by AddToField. After validation it may
        /// be a SpacingLayout, which GetLength and the layout comparison test for.
        /// </summary>
        public ElementSectionSet GetEntryAnalysis(int indx)
        {
            if (CheckField(indx))
            {
                return Entries[indx].Analysis;
            }
            return null;
        }
        public MaterialData GetFirstMaterialSpec()
        {
            return GetMaterialSpec(0);
        }
        /// <summary>
        /// Reads the material parameters of the element's material. It then converts height, width,
        /// depth, density and thermal expansion with the Base* helpers in SetNameUnit2, the
        /// counterpart of the Interface* conversions that GetConcreteMaterial applies before
        /// writing. Returns null for a bad index or when the helper result is not MaterialData.
        /// </summary>
        public MaterialData GetMaterialSpec(int indx)
        {
            if (CheckField(indx))
            {
                Element elem = Entries[indx].RexElement.familyInst;
                MaterialData material = RebarMaterialHelper.ReadMaterialParams(RevitDocument, elem) as MaterialData;
                if (material != null)
                {
                    SetNameUnit2(material);
                    return material;
                }
            }
            return null;
        }
        public ParamSection GetFirstSection(REXSectionTypeCut cut)
        {
            return GetSection(0, cut);
        }
        /// <summary>
        /// Picks one of the four stored section cuts. A bad index, or a cut other than these four,
        /// gives a new empty ParamSection rather than null. A valid entry whose requested cut is
        /// null returns that null.
        /// </summary>
        public ParamSection GetSection(int indx, REXSectionTypeCut cut)
        {
            if (CheckField(indx))
            {
                if (cut == REXSectionTypeCut.Base)
                {
                    return Entries[indx].RexElement.sectionBase;
                }
                if (cut == REXSectionTypeCut.Top)
                {
                    return Entries[indx].RexElement.sectionTop;
                }
                if (cut == REXSectionTypeCut.Long)
                {
                    return Entries[indx].RexElement.sectionLong;
                }
                if (cut == REXSectionTypeCut.Width)
                {
                    return Entries[indx].RexElement.sectionWidth;
                }
            }
            return new ParamSection();
        }
        public Element GetFirstFamilyInstance()
        {
            return GetFamilyInstance(0);
        }
        public Element GetFamilyInstance(int indx)
        {
            if (CheckField(indx))
            {
                return Entries[indx].RexElement.familyInst;
            }
            return null;
        }
        public double GetFirstLength()
        {
            return GetLength(0);
        }
        /// <summary>
        /// Starts from the element length and, when the analysis is a spacing layout, adds half the
        /// width of the first and of the last group. A group whose side flags include Write,
        /// Execute or Admin adds nothing. Example: length 3.0 with end groups 0.4 and 0.6 wide and
        /// none of those flags gives 3.0 + 0.2 + 0.3 = 3.5.
        /// </summary>
        public double GetLength(int indx)
        {
            if (CheckField(indx))
            {
                double length = Entries[indx].RexElement.Length;
                // Before validation, and for kinds that use single groups, the analysis is not a
                // SpacingLayout and the bare length is returned.
                SpacingLayout layout = GetEntryAnalysis(indx) as SpacingLayout;
                if (layout != null)
                {
                    double width = layout.GetGroupWidth(0);
                    ModeFlags side = layout.GetGroupSide(0);
                    if ((side & ModeFlags.Write) != 0)
                        width = 0;
                    if ((side & ModeFlags.Execute) != 0)
                        width = 0;
                    if ((side & ModeFlags.Admin) != 0)
                        width = 0;
                    length += width / 2;

                    // With a single group, last is 0, so half of that group's width is added a
                    // second time.
                    int last = layout.GetGroupCount() - 1;
                    width = layout.GetGroupWidth(last);
                    side = layout.GetGroupSide(last);
                    if ((side & ModeFlags.Write) != 0)
                        width = 0;
                    if ((side & ModeFlags.Execute) != 0)
                        width = 0;
                    if ((side & ModeFlags.Admin) != 0)
                        width = 0;
                    length += width / 2;
                }
                return length;
            }
            return 0;
        }
        public bool HasFirstOpening()
        {
            return HasOpening(0);
        }
        /// <summary>
        /// True when any active group in the entry's analysis has a non-zero group kind. An unknown
        /// index gives a null analysis and therefore false.
        /// </summary>
        public bool HasOpening(int indx)
        {
            ElementSectionSet sse = GetEntryAnalysis(indx);
            if (sse != null)
            {
                for (int indx2 = 0; indx2 < sse.GetGroupCount(); indx2++)
                {
                    if (sse.IsGroupActive(indx2) && sse.GetGroupKind(indx2) != 0)
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Returns the element's material only when the helper result is a concrete material. Other
        /// materials and a null element give null.
        /// </summary>
        public MaterialConcrete FindMaterial(Element elem)
        {
            if (elem != null)
            {
                return RebarMaterialHelper.GetElementMaterial(RevitDocument, elem) as MaterialConcrete;
            }
            return null;
        }

        /// <summary>
        /// Compares the primary values, then the secondary values, of every entry with those of
        /// entry 0 within Tolerance. The second loop starts at 0, so entry 0 is also compared with
        /// itself, which always matches. With no entries both values are 0 and the result is true.
        /// </summary>
        public bool AllSameDimensions()
        {
            double value = GetValue(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (Math.Abs(value - GetValue(i)) > Tolerance)
                {
                    return false;
                }
            }

            value = GetSecondaryValue(0);
            for (int i = 0; i < Entries.Count; i++)
            {
                if (Math.Abs(value - GetSecondaryValue(i)) > Tolerance)
                {
                    return false;
                }
            }

            return true;
        }
        /// <summary>
        /// Exact, case-sensitive string comparison of the primary and secondary labels. Entries
        /// whose level parameter is missing give an empty label and therefore match each other.
        /// </summary>
        public bool AllSameLabels()
        {
            string label = GetLabel(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (label != GetLabel(i))
                {
                    return false;
                }
            }

            label = GetSecondaryLabel(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (label != GetSecondaryLabel(i))
                {
                    return false;
                }
            }

            return true;
        }
        /// <summary>
        /// Returns the shared primary label, or an empty string when the entries differ. An empty
        /// string is also what entries without that level give.
        /// </summary>
        public string GetCommonLabel()
        {
            string label = GetLabel(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (label != GetLabel(i))
                {
                    return "";
                }
            }

            return label;
        }
        public string GetLabel(int indx)
        {
            if (CheckField(indx))
            {
                return BuildLabel(Entries[indx].RexElement);
            }
            return "";
        }
        /// <summary>
        /// Chooses the level parameter that names the host's lower or primary level for the current
        /// kind. Running reads the field level, Failed the base level, Blocked and Succeeded the
        /// wall base level, and the other listed kinds the reference level. Retrying and unlisted
        /// kinds give an empty label.
        /// </summary>
        public string BuildLabel(REXElement elem)
        {
            switch (ElementKind)
            {
                case StatusCode.Running:
                    return GetFieldLevelName(elem.familyInst);
                case StatusCode.Failed:
                    return GetBaseLevelName(elem.familyInst);
                case StatusCode.Queued:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.Retrying:
                    return "";
                case StatusCode.Paused:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.Blocked:
                    return GetWallBaseLevelName(elem.familyInst);
                case StatusCode.Skipped:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.TimedOut:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.Succeeded:
                    return GetWallBaseLevelName(elem.familyInst);
                case StatusCode.Waiting:
                    return GetReferenceLevelName(elem.familyInst);
                default:
                    return "";
            }
        }
        /// <summary>
        /// Only the Failed kind has a base level elevation here, converted through BaseSectionChar.
        /// Every other kind gives 0, as does a missing level.
        /// </summary>
        public double GetElevationValue(REXElement elem)
        {
            if (ElementKind == StatusCode.Failed)
            {
                return GetBaseLevelElevation(elem.familyInst);
            }
            return 0;
        }
        /// <summary>
        /// Same rule as GetCommonLabel, applied to the secondary labels.
        /// </summary>
        public string GetCommonSecondaryLabel()
        {
            string label = GetSecondaryLabel(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (label != GetSecondaryLabel(i))
                {
                    return "";
                }
            }

            return label;
        }
        public string GetSecondaryLabel(int indx)
        {
            if (CheckField(indx))
            {
                return BuildSecondaryLabel(Entries[indx].RexElement);
            }
            return "";
        }
        /// <summary>
        /// Counterpart of BuildLabel for the upper bound. Failed reads the top level and Blocked
        /// and Succeeded the wall top level. Running and the reference-level kinds return the same
        /// level as BuildLabel, so their two labels are equal.
        /// </summary>
        public string BuildSecondaryLabel(REXElement elem)
        {
            switch (ElementKind)
            {
                case StatusCode.Running:
                    return GetFieldLevelName(elem.familyInst);
                case StatusCode.Failed:
                    return GetTopLevelName(elem.familyInst);
                case StatusCode.Queued:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.Retrying:
                    return "";
                case StatusCode.Paused:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.Blocked:
                    return GetWallTopLevelName(elem.familyInst);
                case StatusCode.Skipped:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.TimedOut:
                    return GetReferenceLevelName(elem.familyInst);
                case StatusCode.Succeeded:
                    return GetWallTopLevelName(elem.familyInst);
                case StatusCode.Waiting:
                    return GetReferenceLevelName(elem.familyInst);
                default:
                    return "";
            }
        }
        /// <summary>
        /// Counterpart of GetElevationValue: only Failed gives a top level elevation.
        /// </summary>
        public double GetLevelElevation(REXElement elem)
        {
            if (ElementKind == StatusCode.Failed)
            {
                return GetTopLevelElevation(elem.familyInst);
            }
            return 0;
        }
        /// <summary>
        /// Returns entry 0's primary value when every entry agrees within Tolerance, and 0
        /// otherwise. Since 0 is also a possible real value, AllSameDimensions is the test for
        /// agreement.
        /// </summary>
        public double GetCommonValue()
        {
            double value = GetValue(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (Math.Abs(value - GetValue(i)) > Tolerance)
                {
                    return 0;
                }
            }
            return value;
        }
        public double GetValue(int indx)
        {
            if (CheckField(indx))
            {
                return BuildValue(Entries[indx].RexElement);
            }
            return 0;
        }
        /// <summary>
        /// Reads the offset parameter that goes with BuildLabel's level for each kind and converts
        /// it with BaseSectionChar. Retrying and unlisted kinds give 0.
        /// </summary>
        public double BuildValue(REXElement elem)
        {
            switch (ElementKind)
            {
                case StatusCode.Running:
                    return GetFieldPrimaryValue(elem.familyInst);
                case StatusCode.Failed:
                    return GetBaseOffset(elem.familyInst);
                case StatusCode.Queued:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.Retrying:
                    return 0;
                case StatusCode.Paused:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.Blocked:
                    return GetWallBaseOffset(elem.familyInst);
                case StatusCode.Skipped:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.TimedOut:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.Succeeded:
                    return GetWallBaseOffset(elem.familyInst);
                case StatusCode.Waiting:
                    return GetHostOffset(elem.familyInst);
                default:
                    return 0;
            }
        }
        /// <summary>
        /// Same rule as GetCommonValue, applied to the secondary values.
        /// </summary>
        public double GetCommonSecondaryValue()
        {
            double value = GetSecondaryValue(0);
            for (int i = 1; i < Entries.Count; i++)
            {
                if (Math.Abs(value - GetSecondaryValue(i)) > Tolerance)
                {
                    return 0;
                }
            }
            return value;
        }
        public double GetSecondaryValue(int indx)
        {
            if (CheckField(indx))
            {
                return BuildSecondaryValue(Entries[indx].RexElement);
            }
            return 0;
        }
        /// <summary>
        /// Counterpart of BuildValue: Failed reads the top offset and Blocked and Succeeded the
        /// wall top offset. The hosted kinds read the same host offset as BuildValue, so their
        /// primary and secondary values are equal.
        /// </summary>
        public double BuildSecondaryValue(REXElement elem)
        {
            switch (ElementKind)
            {
                case StatusCode.Running:
                    return GetFieldSecondaryValue(elem.familyInst);
                case StatusCode.Failed:
                    return GetTopOffset(elem.familyInst);
                case StatusCode.Queued:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.Retrying:
                    return 0;
                case StatusCode.Paused:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.Blocked:
                    return GetWallTopOffset(elem.familyInst);
                case StatusCode.Skipped:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.TimedOut:
                    return GetHostOffset(elem.familyInst);
                case StatusCode.Succeeded:
                    return GetWallTopOffset(elem.familyInst);
                case StatusCode.Waiting:
                    return GetHostOffset(elem.familyInst);
                default:
                    return 0;
            }
        }
        /// <summary>
        /// Every listed kind reads the cover parameter that Options2.Flag2 selects. A null element
        /// or an unlisted kind gives an empty string.
        /// </summary>
        public string GetFullLabel(REXElement elem)
        {
            if (elem != null)
            {
                switch (ElementKind)
                {
                    case StatusCode.Running:
                    case StatusCode.Failed:
                    case StatusCode.Paused:
                    case StatusCode.Queued:
                    case StatusCode.Succeeded:
                    case StatusCode.Skipped:
                    case StatusCode.TimedOut:
                    case StatusCode.Blocked:
                    case StatusCode.Retrying:
                    case StatusCode.Waiting:
                    case StatusCode.Cancelled:
                        return GetCoverTypeName(elem.familyInst, Options2.Flag2);
                }
            }
            return "";
        }
        /// <summary>
        /// Like GetFullLabel, but the caller chooses which cover parameter to read.
        /// </summary>
        public string GetLabelWith(REXElement elem, Options2 option)
        {
            if (elem != null)
            {
                switch (ElementKind)
                {
                    case StatusCode.Running:
                    case StatusCode.Failed:
                    case StatusCode.Paused:
                    case StatusCode.Queued:
                    case StatusCode.Succeeded:
                    case StatusCode.Skipped:
                    case StatusCode.TimedOut:
                    case StatusCode.Blocked:
                    case StatusCode.Retrying:
                    case StatusCode.Waiting:
                    case StatusCode.Cancelled:
                        return GetCoverTypeName(elem.familyInst, option);
                }
            }
            return "";
        }
        /// <summary>
        /// Turns a flat coordinate array into points. It returns the vertex that GetAngleSection
        /// reports together with the vertex two places after it, whose index is passed through
        /// GetIndxSect with the point count.
        /// </summary>
        public int[] GetSectionIndices(double[] coords)
        {
            XYZArray points = REXGeomUtility.XYZArrayConvert(coords);
            return ComputeAngleIndices(points);
        }
        public int[] ComputeAngleIndices(XYZArray points)
        {
            int first = 0;
            int second = 0;
            // Only the first index from GetAngleSection is used; second is filled but not read.
            REXGeomUtility.GetAngleSection(points, ref first, ref second);
            int[] result = new int[2];
            result[0] = first;
            result[1] = REXGeomUtilityBase.GetIndxSect(points.Size, first + 2);
            return result;
        }
        public int[] GetNeighbourIndices(double[] coords)
        {
            XYZArray points = REXGeomUtility.XYZArrayConvert(coords);
            return ComputeNeighbourIndices(points);
        }
        /// <summary>
        /// Returns the vertices one place before and one place after the vertex GetAngleSection
        /// reports. Both indices go through GetIndxSect with the point count, so first - 1 and
        /// first + 1 are mapped into the point list even at the ends.
        /// </summary>
        public int[] ComputeNeighbourIndices(XYZArray points)
        {
            int first = 0;
            int second = 0;
            REXGeomUtility.GetAngleSection(points, ref first, ref second);
            int[] result = new int[2];
            result[0] = REXGeomUtilityBase.GetIndxSect(points.Size, first - 1);
            result[1] = REXGeomUtilityBase.GetIndxSect(points.Size, first + 1);
            return result;
        }
        public int[] GetSortedIndices(double[] coords)
        {
            XYZArray points = REXGeomUtility.XYZArrayConvert(coords);
            return ComputeSortedIndices(points);
        }
        /// <summary>
        /// Orders the two neighbours so the one with the lower Y comes first. Equal Y keeps the
        /// original order, and with fewer than four points the order is not changed. Example:
        /// neighbours at Y 2.0 and 1.0 are swapped so the one at 1.0 comes first.
        /// </summary>
        public int[] ComputeSortedIndices(XYZArray points)
        {
            int[] result = ComputeNeighbourIndices(points);
            if (points.Size >= 4)
            {
                XYZ first = points[result[0]];
                XYZ second = points[result[1]];
                if (first.Y > second.Y)
                {
                    int swap = result[0];
                    result[0] = result[1];
                    result[1] = swap;
                }
            }
            return result;
        }
        public string GetCategoryName()
        {
            return GetCategoryNameAt(0);
        }
        /// <summary>
        /// Returns the category name of the host instance, or an empty string for a bad index.
        /// </summary>
        public string GetCategoryNameAt(int indx)
        {
            if (CheckField(indx))
            {
                return Entries[indx].RexElement.familyInst.Category.Name;
            }
            return "";
        }
        public string GetFamilyName()
        {
            return GetFamilyNameAt(0);
        }
        /// <summary>
        /// Looks up the element's type. A family symbol gives its family name, a wall type gives
        /// the string value of a built-in parameter of that type, and any other type or a bad index
        /// gives an empty string.
        /// </summary>
        public string GetFamilyNameAt(int indx)
        {
            string name = "";
            if (CheckField(indx))
            {
                Element elem2 = Entries[indx].RexElement.familyInst;
                Element element_type = RevitDocument.get_Element(elem2.GetTypeId());
                FamilySymbol familySymbol = element_type as FamilySymbol;
                if (familySymbol != null)
                {
                    return familySymbol.Family.Name;
                }
                WallType revit_wallType = element_type as WallType;
                if (revit_wallType != null)
                {
                    return REXGeomUtility.GetParameterStr(revit_wallType, (BuiltInParameter)(-1002002));
                }
            }
            return name;
        }
        public string GetInstanceName()
        {
            return GetInstanceNameAt(0);
        }
        public string GetInstanceNameAt(int indx)
        {
            if (CheckField(indx))
            {
                Element elem = Entries[indx].RexElement.familyInst;
                return elem.Name;
            }
            return "";
        }
        public string GetDisplayName()
        {
            return ComposeDisplayName(0);
        }
        /// <summary>
        /// Joins family and instance names as "family : instance". Either part may be empty, and
        /// the separator is still added.
        /// </summary>
        public string ComposeDisplayName(int indx2)
        {
            string[] array = new string[3];
            array[0] = GetFamilyNameAt(indx2);
            array[1] = " : ";
            array[2] = GetInstanceNameAt(indx2);
            return REXGeomUtilityBase.ConnectString(array);
        }

        /// <summary>
        /// Sends the host to the acceptance test for the current kind. Each test checks the curve
        /// type, the element type, and which section cuts exist with which shapes. Blocked and
        /// unlisted kinds reach the last line and accept nothing.
        /// </summary>
        private bool IsOkSseField(REXElement fsh)
        {
            if (ElementKind == StatusCode.Running)
            {
                return IsOkSseFieldFamily(fsh);
            }
            if (ElementKind == StatusCode.Failed)
            {
                return IsOkSseColumnFamily(fsh);
            }
            if (ElementKind == StatusCode.Queued)
            {
                return IsOkSseFramingFamily(fsh);
            }
            if (ElementKind == StatusCode.Paused)
            {
                return IsOkSseBeamFamily(fsh);
            }
            if (ElementKind == StatusCode.Succeeded)
            {
                return IsOkSseWallFamily(fsh);
            }
            if (ElementKind == StatusCode.TimedOut)
            {
                return IsOkSseFootingFamily(fsh);
            }
            if (ElementKind == StatusCode.Skipped)
            {
                return IsOkSsePadFootFamily(fsh);
            }
            if (ElementKind == StatusCode.Waiting)
            {
                return IsOkSseFloorFamily(fsh);
            }
            if (ElementKind == StatusCode.Cancelled)
            {
                return IsOkSseHostFamily(fsh);
            }
            return ElementKind == StatusCode.Retrying && IsOkSseSlabFamily(fsh);
        }
        /// <summary>
        /// Accepts a straight element of type Section whose base cut is a general contour. The
        /// other cuts are not examined.
        /// </summary>
        private bool IsOkSseFieldFamily(REXElement fsh)
        {
            if (fsh.typeCurveObj != REXCurveType.Line)
            {
                return false;
            }
            if (fsh.typeElement != REXElementType.Section)
            {
                return false;
            }
            if (fsh.sectionBase == null)
            {
                return false;
            }
            if (fsh.sectionBase.type != REXSectionType.Contour)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Accepts a straight Column whose base cut is a contour, a circle, a rounded rectangle or
        /// a rectangle.
        /// </summary>
        private bool IsOkSseColumnFamily(REXElement fsh)
        {
            if (fsh.typeCurveObj != REXCurveType.Line)
            {
                return false;
            }
            if (fsh.typeElement != REXElementType.Column)
            {
                return false;
            }
            if (fsh.sectionBase == null)
            {
                return false;
            }
            if (fsh.sectionBase.type != REXSectionType.Contour && fsh.sectionBase.type != REXSectionType.СirСle && fsh.sectionBase.type != REXSectionType.RectangleRounding && fsh.sectionBase.type != REXSectionType.Rectangle)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Needs a straight Solid with contour base and top cuts at the same angle. The long and
        /// width cuts must be a contour, a rounded rectangle, a rectangle, or a partial cape whose
        /// two hadd values agree within Tolerance. Any flag left false rejects the element.
        /// </summary>
        private bool IsOkSseBeamFamily(REXElement fsh)
        {
            bool baseOk = false;
            bool topOk = false;
            bool longOk = false;
            bool widthOk = false;
            double baseAngle = 0;
            double topAngle = 0;
            if (fsh.typeCurveObj == REXCurveType.Line && fsh.typeElement == REXElementType.Solid)
            {
                if (fsh.sectionBase != null)
                {
                    baseAngle = fsh.sectionBase.angle;
                    if (fsh.sectionBase.type == REXSectionType.Contour)
                    {
                        baseOk = true;
                    }
                }

                if (fsh.sectionTop != null)
                {
                    topAngle = fsh.sectionTop.angle;
                    if (fsh.sectionTop.type == REXSectionType.Contour)
                    {
                        topOk = true;
                    }
                }

                if (fsh.sectionLong != null)
                {
                    if (fsh.sectionLong.type == REXSectionType.Contour)
                    {
                        longOk = true;
                    }

                    if (fsh.sectionLong.type == REXSectionType.RectangleRounding)
                    {
                        longOk = true;
                    }

                    // Example: a partial cape with hadd 0.15 and hadd2 0.15 is accepted, while
                    // 0.15 and 0.20 leaves longOk false unless another test set it.
                    if (fsh.sectionLong.type == REXSectionType.CapePartialy && Math.Abs(fsh.sectionLong.Dimens.hadd - fsh.sectionLong.Dimens.hadd2) < Tolerance)
                    {
                        longOk = true;
                    }

                    if (fsh.sectionLong.type == REXSectionType.Rectangle)
                    {
                        longOk = true;
                    }
                }

                if (fsh.sectionWidth != null)
                {
                    if (fsh.sectionWidth.type == REXSectionType.Contour)
                    {
                        widthOk = true;
                    }

                    if (fsh.sectionWidth.type == REXSectionType.RectangleRounding)
                    {
                        widthOk = true;
                    }

                    if (fsh.sectionWidth.type == REXSectionType.CapePartialy && Math.Abs(fsh.sectionWidth.Dimens.hadd - fsh.sectionWidth.Dimens.hadd2) < Tolerance)
                    {
                        widthOk = true;
                    }

                    if (fsh.sectionWidth.type == REXSectionType.Rectangle)
                    {
                        widthOk = true;
                    }
                }
            }
            // This runs even when the element was not straight or not Solid. Both angles are then
            // 0, and baseOk is already false.
            if (Math.Abs(baseAngle - topAngle) > Tolerance)
            {
                baseOk = false;
            }
            if (!baseOk)
            {
                return false;
            }
            if (!topOk)
            {
                return false;
            }
            if (!longOk)
            {
                return false;
            }
            if (!widthOk)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Accepts any curve except Surface or Empty on a Solid element. Base and top must be
        /// contour or polygon cuts, the width cut must have one of the beam shapes, and the end
        /// points must differ in X or Y. longOk starts true, so the long cut is never checked.
        /// </summary>
        private bool IsOkSseFramingFamily(REXElement fsh)
        {
            bool baseOk = false;
            bool topOk = false;
            bool longOk = true;
            bool widthOk = false;
            bool notVertical = false;
            if (fsh.typeCurveObj != REXCurveType.Surface && fsh.typeCurveObj != REXCurveType.Empty && fsh.typeElement == REXElementType.Solid)
            {
                if (fsh.sectionBase != null)
                {
                    if (fsh.sectionBase.type == REXSectionType.Contour || fsh.sectionBase.type == REXSectionType.Polygon)
                    {
                        baseOk = true;
                    }
                }
                if (fsh.sectionTop != null)
                {
                    if (fsh.sectionTop.type == REXSectionType.Contour || fsh.sectionTop.type == REXSectionType.Polygon)
                    {
                        topOk = true;
                    }
                }
                if (fsh.sectionWidth != null)
                {
                    if (fsh.sectionWidth.type == REXSectionType.Contour)
                    {
                        widthOk = true;
                    }
                    if (fsh.sectionWidth.type == REXSectionType.RectangleRounding)
                    {
                        widthOk = true;
                    }
                    if (fsh.sectionWidth.type == REXSectionType.CapePartialy && Math.Abs(fsh.sectionWidth.Dimens.hadd - fsh.sectionWidth.Dimens.hadd2) < Tolerance)
                    {
                        widthOk = true;
                    }
                    if (fsh.sectionWidth.type == REXSectionType.Rectangle)
                    {
                        widthOk = true;
                    }
                }
                // Only X and Y of the ends are compared. An element whose ends differ only in Z
                // counts as vertical and is rejected.
                if (!REXGeomUtilityBase.IsEqual(fsh.dblStartPoint[0], fsh.dblEndPoint[0]) || !REXGeomUtilityBase.IsEqual(fsh.dblStartPoint[1], fsh.dblEndPoint[1]))
                {
                    notVertical = true;
                }
            }
            return baseOk && topOk && longOk && widthOk && notVertical;
        }
        /// <summary>
        /// Base and top must both be contours, or both partial capes with equal non-zero widths and
        /// equal hadd values. The long and width cuts must be contours, and base and top must have
        /// the same angle.
        /// </summary>
        private bool IsOkSseFootingFamily(REXElement fsh)
        {
            double baseAngle = 0;
            double topAngle = 0;
            bool baseOk = false;
            bool topOk = false;
            bool longOk = false;
            bool widthOk = false;
            REXSectionType type = REXSectionType.NeedSelect;
            REXSectionType rEXSectionType = REXSectionType.NeedSelect;
            if (fsh.typeCurveObj == REXCurveType.Line && fsh.typeElement == REXElementType.Solid)
            {
                if (fsh.sectionBase != null)
                {
                    baseAngle = fsh.sectionBase.angle;
                    type = fsh.sectionBase.type;
                    if (type == REXSectionType.CapePartialy)
                    {
                        REXSectionDimens Dimens = fsh.sectionBase.Dimens;
                        // Example: w = 0.6, w2 = 0.6 and hadd = hadd2 = 0.2 passes, whereas w = w2
                        // = 0 fails because the width must be non-zero.
                        if (Math.Abs(Dimens.w - Dimens.w2) < Tolerance && Math.Abs(Dimens.w) > Tolerance && Math.Abs(Dimens.hadd - Dimens.hadd2) < Tolerance)
                        {
                            baseOk = true;
                        }
                    }
                    if (type == REXSectionType.Contour)
                    {
                        baseOk = true;
                    }
                }
                if (fsh.sectionTop != null)
                {
                    topAngle = fsh.sectionTop.angle;
                    rEXSectionType = fsh.sectionTop.type;
                    if (rEXSectionType == REXSectionType.CapePartialy)
                    {
                        REXSectionDimens Dimens = fsh.sectionTop.Dimens;
                        if (Math.Abs(Dimens.w - Dimens.w2) < Tolerance && Math.Abs(Dimens.w) > Tolerance && Math.Abs(Dimens.hadd - Dimens.hadd2) < Tolerance)
                        {
                            topOk = true;
                        }
                    }
                    if (rEXSectionType == REXSectionType.Contour)
                    {
                        topOk = true;
                    }
                }
                if (fsh.sectionLong != null && fsh.sectionLong.type == REXSectionType.Contour)
                {
                    longOk = true;
                }
                if (fsh.sectionWidth != null && fsh.sectionWidth.type == REXSectionType.Contour)
                {
                    widthOk = true;
                }

                // A contour base over a cape top, or the reverse, is rejected: the two cuts must
                // share their type.
                if (type != rEXSectionType)
                {
                    baseOk = false;
                }

                if (Math.Abs(baseAngle - topAngle) > Tolerance)
                {
                    baseOk = false;
                }
            }
            if (!baseOk)
            {
                return false;
            }
            if (!topOk)
            {
                return false;
            }
            if (!longOk)
            {
                return false;
            }
            if (!widthOk)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Requires circular base and top cuts. The long and width cuts may be absent, but when
        /// present they must be contours.
        /// </summary>
        private bool IsOkSsePadFootFamily(REXElement fsh)
        {
            bool baseOk = false;
            bool topOk = false;
            bool longOk = false;
            bool widthOk = false;
            if (fsh.typeCurveObj == REXCurveType.Line && fsh.typeElement == REXElementType.Solid)
            {
                if (fsh.sectionBase != null && fsh.sectionBase.type == REXSectionType.СirСle)
                {
                    baseOk = true;
                }
                if (fsh.sectionTop != null && fsh.sectionTop.type == REXSectionType.СirСle)
                {
                    topOk = true;
                }
                if (fsh.sectionLong != null)
                {
                    if (fsh.sectionLong.type == REXSectionType.Contour)
                    {
                        longOk = true;
                    }
                }
                else if (fsh.sectionLong == null)
                {
                    longOk = true;
                }

                if (fsh.sectionWidth != null)
                {
                    if (fsh.sectionWidth.type == REXSectionType.Contour)
                    {
                        widthOk = true;
                    }
                }
                else if (fsh.sectionWidth == null)
                {
                    widthOk = true;
                }
            }
            if (!baseOk)
            {
                return false;
            }
            if (!topOk)
            {
                return false;
            }
            if (!longOk)
            {
                return false;
            }
            if (!widthOk)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Accepts a straight WallBase element only when all four cuts are present and are
        /// contours.
        /// </summary>
        private bool IsOkSseWallFamily(REXElement fsh)
        {
            bool baseOk = false;
            bool topOk = false;
            bool longOk = false;
            bool widthOk = false;
            if (fsh.typeCurveObj == REXCurveType.Line && fsh.typeElement == REXElementType.WallBase)
            {
                if (fsh.sectionBase != null && fsh.sectionBase.type == REXSectionType.Contour)
                {
                    baseOk = true;
                }

                if (fsh.sectionTop != null && fsh.sectionTop.type == REXSectionType.Contour)
                {
                    topOk = true;
                }

                if (fsh.sectionLong != null && fsh.sectionLong.type == REXSectionType.Contour)
                {
                    longOk = true;
                }

                if (fsh.sectionWidth != null && fsh.sectionWidth.type == REXSectionType.Contour)
                {
                    widthOk = true;
                }
            }
            if (!baseOk)
            {
                return false;
            }
            if (!topOk)
            {
                return false;
            }
            if (!longOk)
            {
                return false;
            }
            if (!widthOk)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Like the framing test but with no vertical check. Base and top must be contour or
        /// polygon. One side cut must be a contour, a partial cape or a polygon: the width cut, or
        /// the long cut only when the width cut is absent.
        /// </summary>
        private bool IsOkSseFloorFamily(REXElement fsh)
        {
            bool baseOk = false;
            bool topOk = false;
            bool longOk = true;
            bool sideOk = false;
            if (fsh.typeCurveObj != REXCurveType.Surface && fsh.typeCurveObj != REXCurveType.Empty && fsh.typeElement == REXElementType.Solid)
            {
                if (fsh.sectionBase != null)
                {
                    if (fsh.sectionBase.type == REXSectionType.Contour || fsh.sectionBase.type == REXSectionType.Polygon)
                    {
                        baseOk = true;
                    }
                }
                if (fsh.sectionTop != null)
                {
                    if (fsh.sectionTop.type == REXSectionType.Contour || fsh.sectionTop.type == REXSectionType.Polygon)
                    {
                        topOk = true;
                    }
                }
                if (fsh.sectionWidth != null)
                {
                    if (fsh.sectionWidth.type == REXSectionType.Contour)
                    {
                        sideOk = true;
                    }
                    if (fsh.sectionWidth.type == REXSectionType.CapePartialy)
                    {
                        sideOk = true;
                    }
                    if (fsh.sectionWidth.type == REXSectionType.Polygon)
                    {
                        sideOk = true;
                    }
                }

                // A present width cut of another shape leaves sideOk false; the long cut is not
                // consulted then.
                if (fsh.sectionWidth == null && fsh.sectionLong != null)
                {
                    if (fsh.sectionLong.type == REXSectionType.Contour)
                    {
                        sideOk = true;
                    }
                    if (fsh.sectionLong.type == REXSectionType.CapePartialy)
                    {
                        sideOk = true;
                    }
                    if (fsh.sectionLong.type == REXSectionType.Polygon)
                    {
                        sideOk = true;
                    }
                }
            }
            if (baseOk)
            {
                if (topOk)
                {
                    if (longOk)
                        return sideOk;
                }
            }
            return false;
        }
        /// <summary>
        /// Accepts a straight Section element with any base cut, or a straight WallBase element
        /// whose base cut is a contour.
        /// </summary>
        private bool IsOkSseHostFamily(REXElement fsh)
        {
            bool accepted = false;
            if (fsh.typeCurveObj == REXCurveType.Line)
            {
                if (fsh.typeElement == REXElementType.Section)
                {
                    if (fsh.sectionBase != null)
                    {
                        accepted = true;
                    }
                }
                else if (fsh.typeElement == REXElementType.WallBase)
                {
                    if (fsh.sectionBase != null && fsh.sectionBase.type == REXSectionType.Contour)
                    {
                        accepted = true;
                    }
                }
            }
            return accepted;
        }
        /// <summary>
        /// Accepts a surface Slab with a base cut; the shape of that cut is not checked.
        /// </summary>
        private bool IsOkSseSlabFamily(REXElement fsh)
        {
            if (fsh.typeCurveObj == REXCurveType.Surface && fsh.typeElement == REXElementType.Slab && fsh.sectionBase != null)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Rebuilds Candidates from every family instance, wall, opening and floor in the document.
        /// The hosts themselves are skipped, and only the structural types and classes handled by
        /// the current kind's intersection search are kept. These Revit classes are distinct, so
        /// each element is added at most once.
        /// </summary>
        private void CreateRevitElems()
        {
            Candidates.Clear();
            System.Type[] types = new System.Type[4];
            types[0] = typeof(FamilyInstance);
            types[1] = typeof(Wall);
            types[2] = typeof(Opening);
            types[3] = typeof(Floor);
            IList<Element> elements = REXGeomUtility.FilterElements(RevitDocument, types);
            foreach (Element elem in elements)
            {
                // Hosts are excluded so that no host is tested against itself.
                if (IsEntryElement(elem))
                    continue;

                FamilyInstance instance = elem as FamilyInstance;
                if (instance != null)
                {
                    if (ElementKind == StatusCode.Running)
                    {
                        // Running takes columns and footings, Paused columns, TimedOut footings,
                        // and Failed footings and beams. Other kinds take no family instances.
                        if (instance.StructuralType == StructuralType.Column || instance.StructuralType == StructuralType.Footing)
                            Candidates.Add(instance);
                    }
                    else if (ElementKind == StatusCode.Paused)
                    {
                        if (instance.StructuralType == StructuralType.Column)
                            Candidates.Add(instance);
                    }
                    else if (ElementKind == StatusCode.TimedOut)
                    {
                        if (instance.StructuralType == StructuralType.Footing)
                            Candidates.Add(instance);
                    }
                    else if (ElementKind == StatusCode.Failed)
                    {
                        if (instance.StructuralType == StructuralType.Footing || instance.StructuralType == StructuralType.Beam)
                            Candidates.Add(instance);
                    }
                }

                Wall wall = elem as Wall;
                if (wall != null)
                {
                    // Walls are candidates for Running, Queued and Waiting; openings only for
                    // Succeeded; floors for Failed, Cancelled and Running.
                    if (ElementKind == StatusCode.Running || ElementKind == StatusCode.Queued || ElementKind == StatusCode.Waiting)
                        Candidates.Add(wall);
                }

                Opening opening = elem as Opening;
                if (opening != null && ElementKind == StatusCode.Succeeded)
                {
                    Candidates.Add(opening);
                }

                Floor floor = elem as Floor;
                if (floor != null)
                {
                    if (ElementKind == StatusCode.Failed || ElementKind == StatusCode.Cancelled || ElementKind == StatusCode.Running)
                        Candidates.Add(floor);
                }
            }
        }
        /// <summary>
        /// Linear scan comparing integer ids, so its cost grows with the number of entries for each
        /// document element.
        /// </summary>
        private bool IsEntryElement(Element elem)
        {
            for (int i = 0; i < Entries.Count; i++)
            {
                if (elem.Id.IntegerValue == Entries[i].RexElement.familyInst.Id.IntegerValue)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// For one host, converts every candidate to concrete geometry in the host's frame,
        /// classifies how it meets the host with the search for the current kind, and keeps each
        /// hit with its contact point and kind. Kinds whose neighbours are single objects get one
        /// group per hit; the other kinds get a spacing layout ordered along the host axis.
        /// </summary>
        private bool CheckColumnOverlapFields(ElementEntry entry, LevelFlags apply)
        {
            List<XYZ> points = new List<XYZ>();
            List<REXElement> elements = new List<REXElement>();
            List<Features2> kinds = new List<Features2>();
            REXElement host = entry.RexElement;
            for (int i = 0; i < Candidates.Count; i++)
            {
                // Candidates that cannot be converted, or cannot be moved into the host frame, are
                // skipped silently.
                REXElement candidate = Analyser.GetElemConcrete(Candidates[i], true);
                if (candidate == null)
                    continue;

                // Moving the candidate into the host's transform lets the searches below compare
                // its coordinates directly with the host's own points and boxes.
                candidate = Analyser.TransformElem(candidate, host.rvtTransform);
                if (candidate == null)
                    continue;

                // The searches for Succeeded and Cancelled take no point, so it stays at the
                // origin for them. Both of those kinds go to BuildSingleGroups, which does not use
                // the points.
                XYZ point = new XYZ();
                Features2 kind = Features2.None;
                if (ElementKind == StatusCode.Running)
                {
                    kind = FindFieldIntersection(host, candidate, ref point);
                }
                else if (ElementKind == StatusCode.Failed)
                {
                    kind = FindColumnIntersection(host, candidate, ref point);
                }
                else if (ElementKind == StatusCode.Paused)
                {
                    kind = FindStackedIntersection(host, candidate, ref point);
                    // For Paused, Queued and Waiting, CheckConcreteMaterial may retype a
                    // non-concrete candidate's base cut to Polygon. It also drops a concrete
                    // candidate whose base cut is already a polygon.
                    if (!CheckConcreteMaterial(candidate))
                        kind = Features2.None;
                }
                else if (ElementKind == StatusCode.Queued)
                {
                    kind = FindBearingIntersection(host, candidate, ref point);
                    if (!CheckConcreteMaterial(candidate))
                        kind = Features2.None;
                }
                else if (ElementKind == StatusCode.Waiting)
                {
                    kind = FindBearingIntersection(host, candidate, ref point);
                    if (!CheckConcreteMaterial(candidate))
                        kind = Features2.None;
                }
                else if (ElementKind == StatusCode.TimedOut)
                {
                    kind = FindStackedIntersection(host, candidate, ref point);
                    // For TimedOut, a stacked candidate with a polygon base or top cut is dropped.
                    if (!IsDefinedSection(candidate))
                        kind = Features2.None;
                }
                else if (ElementKind == StatusCode.Succeeded)
                {
                    kind = FindHostedOpening(host, candidate);
                }
                else if (ElementKind == StatusCode.Cancelled)
                {
                    kind = FindFloorIntersection(host, candidate);
                }

                if (kind != Features2.None)
                {
                    points.Add(point);
                    elements.Add(candidate);
                    kinds.Add(kind);
                }
            }

            // Skipped has no search branch above, so its entries always get an empty group set.
            // Kinds not listed here, including Retrying and Blocked, go to the spacing layout.
            switch (ElementKind)
            {
                case StatusCode.Paused:
                case StatusCode.Succeeded:
                case StatusCode.Skipped:
                case StatusCode.TimedOut:
                case StatusCode.Cancelled:
                    return BuildSingleGroups(entry, elements, kinds, apply);
                default:
                    return BuildSpacingLayout(entry, points, elements, kinds, apply);
            }
        }
        /// <summary>
        /// Wall openings arrive in interface units and are converted to base units on local copies,
        /// so the REXWallAdvanced openings are not changed by this call. Each box is moved into the host
        /// frame, flattened to the X–Z plane, and kept when any corner lies inside the host's long
        /// section.
        /// </summary>
        private void CheckColumnOverlapWallAdv(ElementEntry entry, REXWallAdvanced wall)
        {
            // Unlike the candidate path, the hits here are built from each opening's bounding box
            // and are all recorded as Primary.
            List<REXElement> elements = new List<REXElement>();
            List<Features2> kinds = new List<Features2>();
            REXElement host = entry.RexElement;
            foreach (REXOpeningAdvanced opening in wall.Openings)
            {
                double x = ThisExtension.Units.BaseFromInterface(opening.Shape.BBox2D.Start.X, REXUnits.EnumUnits.Dimensions_StructureDim);
                double y = ThisExtension.Units.BaseFromInterface(opening.Shape.BBox2D.Start.Y, REXUnits.EnumUnits.Dimensions_StructureDim);
                double z = ThisExtension.Units.BaseFromInterface(opening.Shape.BBox2D.Start.Z, REXUnits.EnumUnits.Dimensions_StructureDim);
                XYZ baseStart = new XYZ(x, y, z);

                x = ThisExtension.Units.BaseFromInterface(opening.Shape.BBox2D.End.X, REXUnits.EnumUnits.Dimensions_StructureDim);
                y = ThisExtension.Units.BaseFromInterface(opening.Shape.BBox2D.End.Y, REXUnits.EnumUnits.Dimensions_StructureDim);
                z = ThisExtension.Units.BaseFromInterface(opening.Shape.BBox2D.End.Z, REXUnits.EnumUnits.Dimensions_StructureDim);
                XYZ baseEnd = new XYZ(x, y, z);

                // Both corners are moved into the host's local frame so that they can be compared
                // with the host's long section.
                XYZ start = REXGeomUtility.TransformSinglePt2Local(baseStart, entry.RexElement.rvtTransform);
                XYZ end = REXGeomUtility.TransformSinglePt2Local(baseEnd, entry.RexElement.rvtTransform);

                // Rectangle in the host's local X–Z plane with Y set to 0, listed corner by
                // corner. It becomes the contour of the new opening element.
                XYZArray contour = new XYZArray();
                contour.Append(new XYZ(end.X, 0, end.Z));
                contour.Append(new XYZ(end.X, 0, start.Z));
                contour.Append(new XYZ(start.X, 0, start.Z));
                contour.Append(new XYZ(start.X, 0, end.Z));

                // The same corners with Z moved into Y, because the inside test reads only X and
                // Y. The long section is tested in that same layout.
                XYZArray flat = new XYZArray();
                for (int i = 0; i < contour.Size; i++)
                {
                    flat.Append(new XYZ(contour[i].X, contour[i].Z, 0));
                }

                if (REXGeomUtility.InsideObjectXY(host.sectionLong.rvtContour, flat[0]) ||
                    REXGeomUtility.InsideObjectXY(host.sectionLong.rvtContour, flat[1]) ||
                    REXGeomUtility.InsideObjectXY(host.sectionLong.rvtContour, flat[2]) ||
                    REXGeomUtility.InsideObjectXY(host.sectionLong.rvtContour, flat[3]))
                {
                    // The opening has no Revit element. It is built from the contour as a Long
                    // cut.
                    REXElement openingElement = new REXElement((Element)null, contour, REXSectionTypeCut.Long, CommandData);
                    elements.Add(openingElement);
                    kinds.Add(Features2.Primary);
                }
            }
            // LevelFlags.Low is the section filter here instead of a caller value. The result,
            // which is always true, is not used.
            BuildSingleGroups(entry, elements, kinds, LevelFlags.Low);
        }
        /// <summary>
        /// Creates a new section set with one group per hit, in the order the candidates were
        /// scanned, and stores it as the entry's Analysis. It always reports success, so the
        /// single-group kinds never add a position problem.
        /// </summary>
        private bool BuildSingleGroups(ElementEntry entry, List<REXElement> elements, List<Features2> kinds, LevelFlags apply)
        {
            ElementSectionSet analysis = new ElementSectionSet(entry.RexElement);
            analysis.SetSectionFilter(apply);
            for (int i = 0; i < elements.Count; i++)
            {
                AddSingleGroup(analysis, elements[i], kinds[i]);
            }
            entry.Analysis = analysis;
            return true;
        }
        /// <summary>
        /// Projects the host ends and each hit onto the host's dominant axis and sorts the
        /// stations. Gaps between distinct stations become spacings, and hits that share a station
        /// become one group.
        /// </summary>
        private bool BuildSpacingLayout(ElementEntry entry, List<XYZ> points, List<REXElement> elements, List<Features2> kinds, LevelFlags apply)
        {
            REXElement host = entry.RexElement;
            List<double> group = new List<double>();
            // Row 0 holds an index into elements: -1 for the two host ends and -2 for a skipped
            // hit. Row 1 holds the coordinate along the axis. Columns 0 and Count + 1 are the host
            // start and end.
            double[,] positions = new double[2, elements.Count + 2];
            XYZ start = host.rvtStartPoint;
            XYZ end = host.rvtEndPoint;
            // A host whose start and end coincide within LooseTolerance is stretched over its box
            // height, so a point-like host still gets an axis along Z.
            if (REXGeomUtility.GetLength(REXGeomUtility.SubXYZ(end, start)) < LooseTolerance)
            {
                start = new XYZ(start.X, start.Y, host.rvtBox[0].Z);
                end = new XYZ(end.X, end.Y, host.rvtBox[1].Z);
            }
            // Orientation 0, 1 and 2 select X, Y or Z as the station coordinate. Any other value
            // leaves both end stations at 0.
            int orient = REXGeomUtility.GetTypeLineOrient(start, end);
            positions[0, 0] = -1;
            positions[0, positions.GetUpperBound(1)] = -1;
            if (orient == 0)
            {
                positions[1, 0] = start.X;
                positions[1, positions.GetUpperBound(1)] = end.X;
            }
            else if (orient == 1)
            {
                positions[1, 0] = start.Y;
                positions[1, positions.GetUpperBound(1)] = end.Y;
            }
            else if (orient == 2)
            {
                positions[1, 0] = start.Z;
                positions[1, positions.GetUpperBound(1)] = end.Z;
            }

            for (int i = 0; i < elements.Count; i++)
            {
                REXElement element = elements[i];
                XYZ point = points[i];
                // Bars, and hits whose station lies outside the host's span, are marked -2 and
                // ignored by every later loop.
                if (element.typeElement != REXElementType.Bar && IsWithinRange(point, orient, positions))
                {
                    positions[0, i + 1] = i;
                    if (orient == 0)
                        positions[1, i + 1] = point.X;
                    if (orient == 1)
                        positions[1, i + 1] = point.Y;
                    if (orient == 2)
                        positions[1, i + 1] = point.Z;
                }
                else
                {
                    positions[0, i + 1] = -2;
                    positions[1, i + 1] = 0;
                }
            }

            // Sorts the columns so the following loops walk the stations in order along the axis.
            // The -1 and -2 markers in row 0 stay with their coordinates.
            REXGeomUtilityBase.QuickSortSpec(ref positions, 1);
            int upper = positions.GetUpperBound(1);

            SpacingLayout layout = new SpacingLayout(entry.RexElement);
            layout.SetSectionFilter(apply);

            // current starts at the first kept station, so the spacing loop measures its first gap
            // from there.
            double current = 0;
            for (int i = 0; i <= upper; i++)
            {
                if (positions[0, i] != -2)
                {
                    current = positions[1, i];
                    break;
                }
            }
            // Each gap larger than LooseTolerance between consecutive kept stations becomes a
            // spacing. Example: stations 0, 1.2, 1.2 and 4.0 give the spacings 1.2 and 2.8; the
            // repeated 1.2 adds nothing.
            for (int i = 1; i <= upper; i++)
            {
                if (positions[0, i] != -2)
                {
                    double distance = Math.Abs(current - positions[1, i]);
                    current = positions[1, i];
                    if (distance > LooseTolerance)
                        layout.AddSegment(distance);
                }
            }

            // Groups consecutive kept columns that share a station. A host end (-1) is only a
            // placeholder, and the first hit at the same station replaces it. So a station holding
            // only a host end gives an empty group, and a station with hits lists only those hits.
            for (int i = 0; i <= upper; i++)
            {
                if (positions[0, i] == -2)
                    continue;

                current = positions[1, i];
                group.Clear();
                for (int j = i; j <= upper; j++)
                {
                    if (positions[0, j] == -2)
                        continue;

                    // A column farther than LooseTolerance from the station's first column starts
                    // the next group.
                    if (!(Math.Abs(current - positions[1, j]) < LooseTolerance))
                        break;

                    double index = positions[0, j];
                    if (index == -1 && group.Count == 0)
                    {
                        group.Add(index);
                    }
                    else if (index != -1 && group.Count != 0)
                    {
                        if (group[group.Count - 1] == -1)
                            group[group.Count - 1] = index;
                        else
                            group.Add(index);
                    }
                    else if (index != -1)
                    {
                        group.Add(index);
                    }
                    // Moves the outer loop to the last column of this station, so that its next
                    // pass starts at the following station.
                    i = j;
                }
                AddSpacingGroup(layout, group, elements, kinds);
            }

            entry.Analysis = layout;
            // A layout with no spacings, because every station lies within LooseTolerance of the
            // others, counts as failure. Validate reports that against the position view.
            if (layout.CountSpacings() != 0)
                return true;

            return false;
        }
        /// <summary>
        /// Accepts a value between the two end stations in either order, with both ends included
        /// within Tolerance. Example: ends 5.0 and 2.0 accept 3.5 through the second test, because
        /// the host may run backwards along the axis.
        /// </summary>
        private bool IsWithinRange(XYZ point, int orient, double[,] positions)
        {
            double value = 0;
            double first = positions[1, 0];
            double last = positions[1, positions.GetUpperBound(1)];
            if (orient == 0)
                value = point.X;
            else if (orient == 1)
                value = point.Y;
            else
                value = point.Z;

            if ((first < value || Math.Abs(first - value) < Tolerance) && (last > value || Math.Abs(last - value) < Tolerance))
                return true;

            if ((first > value || Math.Abs(first - value) < Tolerance) && (last < value || Math.Abs(last - value) < Tolerance))
                return true;

            return false;
        }
        /// <summary>
        /// Tests only family instances that have a base cut. If the symbol's material is neither
        /// concrete nor precast concrete, the base cut is retyped to Polygon and the element is
        /// still accepted. A concrete element is rejected only when its base cut is already a
        /// polygon.
        /// </summary>
        private bool CheckConcreteMaterial(REXElement element)
        {
            FamilyInstance instance = element.familyInst as FamilyInstance;
            if (instance != null && element.sectionBase != null)
            {
                StructuralMaterialType materialType = REXGeomUtility.GetFamilyMaterial(instance.Symbol);
                if (materialType != StructuralMaterialType.Concrete && materialType != StructuralMaterialType.PrecastConcrete)
                {
                    element.sectionBase.type = REXSectionType.Polygon;
                }
                else if (element.sectionBase.type == REXSectionType.Polygon)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Rejects a family instance with a base cut when either its base or its top cut is a
        /// polygon. Any other element passes.
        /// </summary>
        private bool IsDefinedSection(REXElement element)
        {
            FamilyInstance instance = element.familyInst as FamilyInstance;
            if (instance != null && element.sectionBase != null)
            {
                if (element.sectionBase.type == REXSectionType.Polygon || element.sectionTop.type == REXSectionType.Polygon)
                    return false;
            }
            return true;
        }
        /// <summary>
        /// Classifies how a straight element or a slab meets the host. Combined means it passes
        /// both the bottom and the top of the host's base contour, Secondary that it extends only
        /// below, and Tertiary only above. Section and slab elements lying within the host depth
        /// are Primary. point receives the contact station used for the spacing layout.
        /// </summary>
        private Features2 FindFieldIntersection(REXElement host, REXElement element, ref XYZ point)
        {
            // None comes back at once only for an element that is neither straight nor a slab.
            if (element.typeCurveObj != REXCurveType.Line && element.typeElement != REXElementType.Slab)
                return Features2.None;

            // The box of the host's base contour gives the host bottom (hostBox[0].Z) and top
            // (hostBox[1].Z).
            XYZArray hostBox = REXGeomUtility.GetBoundaryBox(host.sectionBase.rvtContourFaceCoord);
            XYZ lower = new XYZ();
            XYZ upper = new XYZ();
            XYZ elemStart = XyzExtensions.Copy(element.rvtStartPoint);
            XYZ elemEnd = XyzExtensions.Copy(element.rvtEndPoint);
            XYZ[] bottomLine = new XYZ[2];
            XYZ[] topLine = new XYZ[2];
            bottomLine[0] = XyzExtensions.Copy(host.rvtStartPoint);
            bottomLine[1] = XyzExtensions.Copy(host.rvtEndPoint);
            topLine[0] = XyzExtensions.Copy(host.rvtStartPoint);
            topLine[1] = XyzExtensions.Copy(host.rvtEndPoint);

            XYZArray elemBox = REXGeomUtility.GetBoundaryBox(element.sectionBase.rvtContourFaceCoord);
            XYZ boxMin = elemBox[0];
            XYZ boxMax = elemBox[1];
            // The element's axis is rebuilt through the centre of its base contour box; its own
            // end heights are kept.
            XYZ center = new XYZ((boxMin.X + boxMax.X) / 2, (boxMin.Y + boxMax.Y) / 2, boxMin.Z);
            elemStart = new XYZ(center.X, center.Y, elemStart.Z);
            elemEnd = new XYZ(center.X, center.Y, elemEnd.Z);
            // The host line is extended at each end by half the element's width, so an element
            // flush with a host end still crosses it. Example: a host from x = 0 to x = 5 along X,
            // with an element 0.4 wide, gives a line from -0.2 to 5.2.
            double elemWidth = Math.Abs(elemBox[1].X - elemBox[0].X);

            XYZ backward = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(bottomLine[0], bottomLine[1]));
            XYZ forward = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(bottomLine[1], bottomLine[0]));
            backward = REXGeomUtility.MultiplyVector(backward, 0.5 * elemWidth);
            forward = REXGeomUtility.MultiplyVector(forward, 0.5 * elemWidth);
            bottomLine[0] = REXGeomUtility.AddXYZ(bottomLine[0], backward);
            bottomLine[1] = REXGeomUtility.AddXYZ(bottomLine[1], forward);
            topLine[0] = REXGeomUtility.AddXYZ(topLine[0], backward);
            topLine[1] = REXGeomUtility.AddXYZ(topLine[1], forward);
            // One copy of the extended line is dropped to the host bottom and the other raised to
            // the host top, giving two parallel probe lines.
            bottomLine[0] = REXGeomUtility.SubXYZ(bottomLine[0], new XYZ(0, 0, bottomLine[0].Z - hostBox[0].Z));
            bottomLine[1] = REXGeomUtility.SubXYZ(bottomLine[1], new XYZ(0, 0, bottomLine[1].Z - hostBox[0].Z));
            topLine[0] = REXGeomUtility.SubXYZ(topLine[0], new XYZ(0, 0, topLine[0].Z - hostBox[1].Z));
            topLine[1] = REXGeomUtility.SubXYZ(topLine[1], new XYZ(0, 0, topLine[1].Z - hostBox[1].Z));

            XYZArray contour = element.sectionBase.rvtContour;
            XYZArray baseFace = null;
            XYZArray topFace = null;
            XYZArray widthFace = null;
            XYZArray longFace = null;
            int orient = REXGeomUtility.GetTypeLineOrient(elemStart, elemEnd);
            // A vertical element is crossed first with the bottom probe and then with the top one.
            // The crossing gives lower and upper contact points one host depth apart.
            if (orient == 2)
            {
                if (REXGeomUtility.PointCorssLine3D(elemStart, elemEnd, bottomLine[0], bottomLine[1], true, out lower))
                {
                    upper = REXGeomUtility.SubXYZ(lower, new XYZ(0, 0, lower.Z - hostBox[1].Z));
                    point = lower;
                }
                else if (REXGeomUtility.PointCorssLine3D(elemStart, elemEnd, topLine[0], topLine[1], true, out upper))
                {
                    lower = REXGeomUtility.SubXYZ(upper, new XYZ(0, 0, upper.Z - hostBox[0].Z));
                    point = upper;
                }
                else
                {
                    // When neither probe is crossed, an element whose axis lies within half its
                    // face height of the host line in Y is moved onto that line's Y and tried
                    // again. Otherwise there is no contact.
                    XYZArray faceBox = REXGeomUtility.GetBoundaryBox(element.sectionBase.rvtContourFaceCoord);
                    double faceHeight = Math.Abs(faceBox[0].Y - faceBox[1].Y);
                    double halfHeight = 0.5 * faceHeight;
                    double offset = Math.Abs(bottomLine[0].Y - elemEnd.Y);
                    if (offset <= halfHeight + Tolerance && Math.Abs(elemStart.Y - elemEnd.Y) < Tolerance)
                    {
                        elemStart = new XYZ(elemStart.X, bottomLine[0].Y, elemStart.Z);
                        elemEnd = new XYZ(elemEnd.X, bottomLine[0].Y, elemEnd.Z);
                        if (REXGeomUtility.PointCorssLine3D(elemStart, elemEnd, bottomLine[0], bottomLine[1], true, out lower))
                        {
                            upper = REXGeomUtility.SubXYZ(lower, new XYZ(0, 0, lower.Z - hostBox[1].Z));
                            point = lower;
                        }
                        else if (REXGeomUtility.PointCorssLine3D(elemStart, elemEnd, topLine[0], topLine[1], true, out upper))
                        {
                            lower = REXGeomUtility.SubXYZ(upper, new XYZ(0, 0, upper.Z - hostBox[0].Z));
                            point = upper;
                        }
                        else
                        {
                            return Features2.None;
                        }
                    }
                    else
                    {
                        return Features2.None;
                    }
                }

                // Compares the element's ends with the contact heights, requiring a margin beyond
                // LooseTolerance. Both ends outside gives Combined, only the lower end Secondary,
                // only the upper end Tertiary. AdjustEndPoints moves a host end for the first two.
                if (elemStart.Z < lower.Z && Math.Abs(elemStart.Z - lower.Z) > LooseTolerance && elemEnd.Z > upper.Z && Math.Abs(elemEnd.Z - upper.Z) > LooseTolerance)
                {
                    AdjustEndPoints(host, contour, point);
                    return Features2.Combined;
                }
                if (elemStart.Z < lower.Z && Math.Abs(elemStart.Z - lower.Z) > LooseTolerance)
                {
                    AdjustEndPoints(host, contour, point);
                    return Features2.Secondary;
                }
                if (elemEnd.Z > upper.Z && Math.Abs(elemEnd.Z - upper.Z) > LooseTolerance)
                {
                    return Features2.Tertiary;
                }
            }
            else
            {
                // For other orientations the first usable face is taken: the base face if present,
                // otherwise a top, width or long face whose BasisZ has no Z component.
                if (element.sectionBase != null)
                    baseFace = element.sectionBase.rvtContourFaceCoord;
                if (element.sectionTop != null)
                    topFace = element.sectionTop.rvtContourFaceCoord;
                if (element.sectionWidth != null)
                    widthFace = element.sectionWidth.rvtContourFaceCoord;
                if (element.sectionLong != null)
                    longFace = element.sectionLong.rvtContourFaceCoord;

                XYZArray face = null;
                if (baseFace != null)
                {
                    contour = baseFace;
                    face = element.sectionBase.rvtContourFaceCoord;
                }
                else if (topFace != null && element.sectionTop.transformFace.BasisZ.Z == 0)
                {
                    contour = topFace;
                    face = element.sectionTop.rvtContourFaceCoord;
                }
                else if (widthFace != null && element.sectionWidth.transformFace.BasisZ.Z == 0)
                {
                    contour = widthFace;
                    face = element.sectionWidth.rvtContourFaceCoord;
                }
                else if (longFace != null && element.sectionLong.transformFace.BasisZ.Z == 0)
                {
                    contour = longFace;
                    face = element.sectionLong.rvtContourFaceCoord;
                }

                if (face != null)
                {
                    // The crossing is found in plan, so every Z value is set to 0 first.
                    elemStart = new XYZ(elemStart.X, elemStart.Y, 0);
                    elemEnd = new XYZ(elemEnd.X, elemEnd.Y, 0);
                    bottomLine[0] = new XYZ(bottomLine[0].X, bottomLine[0].Y, 0);
                    bottomLine[1] = new XYZ(bottomLine[1].X, bottomLine[1].Y, 0);
                    if (REXGeomUtility.PointCorssLine3D(elemStart, elemEnd, bottomLine[0], bottomLine[1], true, out lower))
                    {
                        // The ratios along the element and along the host line give each one's
                        // height at the crossing by linear interpolation.
                        double elemRatio = REXGeomUtility.LineRelativeRatio(elemStart, elemEnd, lower);
                        double hostRatio = REXGeomUtility.LineRelativeRatio(bottomLine[0], bottomLine[1], lower);
                        face = REXGeomUtility.GetBoundaryBox(face);
                        double elemTop = element.rvtStartPoint.Z + (element.rvtEndPoint.Z - element.rvtStartPoint.Z) * elemRatio;
                        double elemBottom = elemTop;
                        double hostTop = topLine[0].Z + (topLine[1].Z - topLine[0].Z) * hostRatio;
                        double hostBottom = hostTop;
                        // These four lines set elemBottom and elemTop to the bottom and top of the
                        // element's face box, and hostBottom and hostTop to the host box, in place
                        // of the interpolated heights. point is then put halfway up the element
                        // face.
                        elemBottom -= elemBottom - face[0].Z;
                        elemTop -= elemTop - face[1].Z;
                        hostBottom -= hostBottom - hostBox[0].Z;
                        hostTop -= hostTop - hostBox[1].Z;
                        point = new XYZ(lower.X, lower.Y, elemBottom + (elemTop - elemBottom) / 2);
                        // Sections and slabs count as Primary when their top is at or below the
                        // host top and above the host bottom.
                        if (element.typeElement == REXElementType.Section || element.typeElement == REXElementType.Slab)
                        {
                            if ((hostTop > elemTop || Math.Abs(hostTop - elemTop) < LooseTolerance) && hostBottom < elemTop)
                                return Features2.Primary;
                        }
                        else
                        {
                            if (elemBottom < hostBottom && elemTop > hostTop)
                            {
                                AdjustEndPoints(host, contour, point);
                                return Features2.Combined;
                            }
                            // The && binds before the ||, so an element top that meets the host
                            // bottom within LooseTolerance is Secondary on its own.
                            if (elemBottom < hostBottom && elemTop > hostBottom || Math.Abs(elemTop - hostBottom) < LooseTolerance)
                            {
                                AdjustEndPoints(host, contour, point);
                                return Features2.Secondary;
                            }
                            if (elemTop > hostTop && elemBottom < hostTop || Math.Abs(elemBottom - hostTop) < LooseTolerance)
                            {
                                return Features2.Tertiary;
                            }
                        }
                    }
                }
            }
            return Features2.None;
        }
        /// <summary>
        /// Finds where an element meets the host column's axis. A slab is first replaced by a short
        /// segment through the column axis at the slab's end height, with half its thickness tw
        /// above and below. Secondary means the element meets the column start and Tertiary the
        /// column end; point receives that end.
        /// </summary>
        private Features2 FindColumnIntersection(REXElement host, REXElement element, ref XYZ point)
        {
            double upperOffset = 0;
            double lowerOffset = 0;
            XYZArray firstFace = null;
            XYZArray secondFace = null;
            XYZArray thirdFace = null;
            XYZArray fourthFace = null;
            XYZ crossing = new XYZ();
            XYZ hostStart = host.rvtStartPoint;
            XYZ hostEnd = host.rvtEndPoint;
            XYZ elemStart = element.rvtStartPoint;
            XYZ elemEnd = element.rvtEndPoint;
            if (element.typeElement == REXElementType.Slab)
            {
                // probeTop lifts the host end by 1. The slab must contain, in plan, either the
                // column start or that raised point.
                XYZ probeTop = new XYZ(hostEnd.X, hostEnd.Y, hostEnd.Z + 1);
                if (!REXGeomUtility.InsideObjectXY(element.sectionBase.rvtContourFaceCoord, hostStart) && !REXGeomUtility.InsideObjectXY(element.sectionBase.rvtContourFaceCoord, probeTop))
                    return Features2.None;

                XYZ direction = REXGeomUtility.SubXYZ(elemEnd, elemStart);
                direction = REXGeomUtility.UnitVector(direction);
                XYZ origin = new XYZ(hostStart.X, hostStart.Y, elemEnd.Z);
                // The new slab segment runs one unit either way along the slab's own direction
                // from the column axis, so it is two units long.
                XYZ newStart = REXGeomUtility.AddXYZ(origin, REXGeomUtility.MultiplyVector(direction, 1));
                XYZ newEnd = REXGeomUtility.AddXYZ(origin, REXGeomUtility.MultiplyVector(direction, -1));
                lowerOffset = -element.sectionBase.Dimens.tw / 2;
                upperOffset = element.sectionBase.Dimens.tw / 2;
                element.Set_EndPoint = newEnd;
                element.Set_StartPoint = newStart;
                elemStart = element.rvtStartPoint;
                elemEnd = element.rvtEndPoint;
            }

            XYZ lineStart = elemStart;
            XYZ lineEnd = elemEnd;
            XYZ axisStart = hostStart;
            // The column axis is extended by 1 at its end for the crossing test, the same lift
            // used for the slab probe.
            XYZ axisEnd = new XYZ(hostEnd.X, hostEnd.Y, hostEnd.Z + 1);
            if (element.sectionBase != null)
                firstFace = element.sectionBase.rvtContourFaceCoord;
            if (element.sectionTop != null)
                secondFace = element.sectionTop.rvtContourFaceCoord;
            if (element.sectionWidth != null)
                thirdFace = element.sectionWidth.rvtContourFaceCoord;
            if (element.sectionLong != null)
                fourthFace = element.sectionLong.rvtContourFaceCoord;

            if (REXGeomUtility.PointCorssLine3D(lineStart, lineEnd, axisStart, axisEnd, false, out crossing))
            {
                // The crossing must lie within the box outline of the column's base contour,
                // tested at the box bottom height.
                XYZArray hostBox = REXGeomUtility.GetBoundaryBox(host.sectionBase.rvtContourFaceCoord);
                XYZ probe = new XYZ(crossing.X, crossing.Y, hostBox[0].Z);
                XYZArray outline = new XYZArray();
                outline.Append(hostBox[0]);
                outline.Append(new XYZ(hostBox[0].X, hostBox[1].Y, hostBox[1].Z));
                outline.Append(hostBox[1]);
                outline.Append(new XYZ(hostBox[1].X, hostBox[0].Y, hostBox[1].Z));
                outline.Append(hostBox[0]);
                if (REXGeomUtility.InsideObjectXY(outline, probe))
                {
                    double ratio = REXGeomUtility.LineRelativeRatio(lineStart, lineEnd, crossing);
                    XYZArray contour = null;
                    if (firstFace != null && element.sectionBase.transformFace.BasisZ.Z == 0)
                        contour = element.sectionBase.rvtContour;
                    else if (secondFace != null && element.sectionTop.transformFace.BasisZ.Z == 0)
                        contour = element.sectionTop.rvtContour;
                    else if (thirdFace != null && element.sectionWidth.transformFace.BasisZ.Z == 0)
                        contour = element.sectionWidth.rvtContour;
                    else if (fourthFace != null && element.sectionLong.transformFace.BasisZ.Z == 0)
                        contour = element.sectionLong.rvtContour;

                    // The element's depth below and above its axis comes from the Y range of the
                    // chosen contour box. For a slab without a usable contour, the half-thickness
                    // values set above remain.
                    if (contour != null)
                    {
                        contour = REXGeomUtility.GetBoundaryBox(contour);
                        lowerOffset = contour[0].Y;
                        upperOffset = contour[1].Y;
                    }

                    // top and bottom are the element's axis height at the crossing plus those
                    // offsets. Example: axis at 3.0 with offsets -0.25 and 0.25 spans 2.75 to
                    // 3.25, so a column starting at 3.1 is Secondary.
                    double top = element.rvtStartPoint.Z + (element.rvtEndPoint.Z - element.rvtStartPoint.Z) * ratio;
                    double bottom = top;
                    bottom += lowerOffset;
                    top += upperOffset;
                    if ((hostStart.Z < top || Math.Abs(hostStart.Z - top) < LooseTolerance) && (hostStart.Z > bottom || Math.Abs(hostStart.Z - bottom) < LooseTolerance))
                    {
                        point = hostStart;
                        return Features2.Secondary;
                    }
                    if ((hostStart.Z < top || Math.Abs(hostEnd.Z - top) < LooseTolerance) && (axisEnd.Z > bottom || Math.Abs(hostEnd.Z - bottom) < LooseTolerance))
                    {
                        point = hostEnd;
                        return Features2.Tertiary;
                    }
                }
            }
            else
            {
                // When the element does not cross the axis, the column start (Secondary) or end
                // (Tertiary) must lie between the element's end heights, and in plan inside its
                // top or base face.
                if (element.sectionTop != null && element.sectionBase.transformFace.BasisX.X == 1)
                    firstFace = element.sectionTop.rvtContourFaceCoord;
                if (element.sectionBase != null && element.sectionBase.transformFace.BasisX.X == 1)
                    secondFace = element.sectionBase.rvtContourFaceCoord;

                if (firstFace != null)
                {
                    if ((hostStart.Z < elemEnd.Z || Math.Abs(hostStart.Z - elemEnd.Z) < Tolerance) &&
                        (hostStart.Z > elemStart.Z || Math.Abs(hostStart.Z - elemStart.Z) < Tolerance) &&
                        hostEnd.Z > elemEnd.Z && REXGeomUtility.InsideObjectXY(firstFace, hostStart))
                    {
                        point = hostStart;
                        return Features2.Secondary;
                    }
                }
                else if (secondFace != null)
                {
                    if ((hostEnd.Z > elemStart.Z || Math.Abs(hostEnd.Z - elemStart.Z) < Tolerance) &&
                        (hostEnd.Z < elemEnd.Z || Math.Abs(hostEnd.Z - elemEnd.Z) < Tolerance) &&
                        hostStart.Z < elemStart.Z)
                    {
                        if (!REXGeomUtility.InsideObjectXY(secondFace, hostEnd))
                            return Features2.None;

                        point = hostEnd;
                        return Features2.Tertiary;
                    }
                    if ((hostStart.Z < elemEnd.Z || Math.Abs(hostStart.Z - elemEnd.Z) < Tolerance) &&
                        (hostStart.Z > elemStart.Z || Math.Abs(hostStart.Z - elemStart.Z) < Tolerance) &&
                        hostEnd.Z > elemEnd.Z && REXGeomUtility.InsideObjectXY(secondFace, hostStart))
                    {
                        point = hostStart;
                        return Features2.Secondary;
                    }
                }
            }
            return Features2.None;
        }
        /// <summary>
        /// Detects an element standing on the host (Tertiary) or hanging below it (Secondary). For
        /// Tertiary the element must start at or below the host top and end above it; for Secondary
        /// it must end at or above the host bottom and start below it. Every vertex of its base
        /// face must lie in plan inside the host's top or base face.
        /// </summary>
        private Features2 FindStackedIntersection(REXElement host, REXElement element, ref XYZ point)
        {
            XYZ hostMin = host.rvtBox[0];
            XYZ hostMax = host.rvtBox[1];
            XYZ elemStart = element.rvtStartPoint;
            XYZ elemEnd = element.rvtEndPoint;
            double startAboveTop = elemStart.Z - hostMax.Z;
            double endAboveTop = elemEnd.Z - hostMax.Z;
            double bottomAboveEnd = hostMin.Z - elemEnd.Z;
            double bottomAboveStart = hostMin.Z - elemStart.Z;
            // point is the element's start in plan at the host top height. It is set before the
            // tests and stays set even when None is returned.
            point = new XYZ(element.rvtStartPoint.X, element.rvtStartPoint.Y, hostMax.Z);
            if ((startAboveTop < 0 || Math.Abs(startAboveTop) < LooseTolerance) && endAboveTop > 0)
            {
                XYZArray elementFace = element.sectionBase.rvtContourFaceCoord;
                XYZArray hostFace = host.sectionTop.rvtContourFaceCoord;
                bool outside = false;
                for (int i = 0; i < elementFace.Size; i++)
                {
                    if (!REXGeomUtility.InsideObjectXY(hostFace, elementFace[i]))
                    {
                        outside = true;
                        break;
                    }
                }
                if (outside)
                    return Features2.None;

                return Features2.Tertiary;
            }
            if ((bottomAboveEnd < 0 || Math.Abs(bottomAboveEnd) < LooseTolerance) && bottomAboveStart > 0)
            {
                XYZArray elementFace = element.sectionBase.rvtContourFaceCoord;
                XYZArray hostFace = host.sectionBase.rvtContourFaceCoord;
                bool outside = false;
                for (int i = 0; i < elementFace.Size; i++)
                {
                    if (!REXGeomUtility.InsideObjectXY(hostFace, elementFace[i]))
                    {
                        outside = true;
                        break;
                    }
                }
                if (!outside)
                    return Features2.Secondary;
            }
            return Features2.None;
        }
        /// <summary>
        /// Requires the element's start Z minus half its box height to lie on the host top within
        /// LooseTolerance. It is Tertiary when its base face, clamped in X to the host base face
        /// box, lies inside the host top face. Otherwise it is Secondary when the unclamped face
        /// lies inside the host base face.
        /// </summary>
        private Features2 FindBearingIntersection(REXElement host, REXElement element, ref XYZ point)
        {
            XYZArray hostBox = host.rvtBox;
            XYZArray elemBox = element.rvtBox;
            XYZArray faceBox = REXGeomUtility.GetBoundaryBox(host.sectionBase.rvtContourFaceCoord);
            XYZ elemStart = element.rvtStartPoint;
            double gap = elemStart.Z - (elemBox[1].Z - elemBox[0].Z) / 2 - hostBox[1].Z;
            // point is the element's middle projected onto the host axis, set before any test.
            point = GetProjectedMidPoint(host, element);
            if (Math.Abs(gap) < LooseTolerance)
            {
                XYZArray elementFace = element.sectionBase.rvtContourFaceCoord;
                XYZArray hostTopFace = host.sectionTop.rvtContourFaceCoord;
                XYZArray hostBaseFace = host.sectionBase.rvtContourFaceCoord;
                int beyondMax = 0;
                int beyondMin = 0;
                int count = elementFace.Size;
                bool outside = false;
                for (int i = 0; i < count; i++)
                {
                    XYZ vertex = elementFace[i];
                    // Vertices on or beyond a box edge in X are pulled onto that edge. When the
                    // count for one edge reaches the vertex count, the element lies wholly beside
                    // the host and None is returned.
                    if (vertex.X > faceBox[1].X || Math.Abs(vertex.X - faceBox[1].X) < LooseTolerance)
                    {
                        vertex = new XYZ(faceBox[1].X, vertex.Y, vertex.Z);
                        beyondMax++;
                    }
                    if (vertex.X < faceBox[0].X || Math.Abs(vertex.X - faceBox[0].X) < LooseTolerance)
                    {
                        vertex = new XYZ(faceBox[0].X, vertex.Y, vertex.Z);
                        beyondMin++;
                    }
                    if (beyondMax == count || beyondMin == count)
                        return Features2.None;

                    if (!REXGeomUtility.InsideObjectXY(hostTopFace, vertex))
                    {
                        outside = true;
                        break;
                    }
                }
                if (!outside)
                    return Features2.Tertiary;

                outside = false;
                for (int i = 0; i < count; i++)
                {
                    if (!REXGeomUtility.InsideObjectXY(hostBaseFace, elementFace[i]))
                    {
                        outside = true;
                        break;
                    }
                }
                if (!outside)
                    return Features2.Secondary;
            }
            return Features2.None;
        }
        /// <summary>
        /// Only openings whose host id equals this host's id count. Both long faces are flattened
        /// to X–Z, and a single opening vertex inside the host face is enough for Primary.
        /// Floor-hosted openings are typed Slab and are never matched.
        /// </summary>
        private Features2 FindHostedOpening(REXElement host, REXElement element)
        {
            int inside = 0;
            ElementId hostId = host.familyInst.Id;
            Opening opening = element.familyInst as Opening;
            if (opening != null && hostId.IntegerValue == opening.Host.Id.IntegerValue)
            {
                REXElementType hostType = REXElementType.None;
                if (opening.Host is Wall)
                    hostType = REXElementType.WallBase;
                if (opening.Host is Floor)
                    hostType = REXElementType.Slab;

                if (hostType == REXElementType.WallBase)
                {
                    XYZArray openingFace = element.sectionLong.rvtContourFaceCoord;
                    XYZArray hostFace = host.sectionLong.rvtContourFaceCoord;
                    FlattenToXZ(openingFace);
                    FlattenToXZ(hostFace);
                    for (int i = 0; i < openingFace.Size; i++)
                    {
                        if (REXGeomUtility.InsideObjectXY(hostFace, openingFace[i]))
                            inside++;
                    }
                    if (inside >= 1)
                        return Features2.Primary;
                }
            }
            return Features2.None;
        }
        /// <summary>
        /// Handles an element that is level and whose base face contains every point of the host's
        /// floor outline in plan. It looks for a face edge parallel to the host axis that passes
        /// through at least two outline points. Tertiary means the element reaches from at most the
        /// host top to above it; Secondary means it reaches from below the host bottom to at least
        /// that bottom.
        /// </summary>
        private Features2 FindFloorIntersection(REXElement host, REXElement element)
        {
            XYZ hostMin = host.rvtBox[0];
            XYZ hostMax = host.rvtBox[1];
            XYZ elemMin = element.rvtBox[0];
            XYZ elemMax = element.rvtBox[1];
            double bottomAboveTop = elemMin.Z - hostMax.Z;
            double topAboveTop = elemMax.Z - hostMax.Z;
            double hostBelowTop = hostMin.Z - elemMax.Z;
            double hostBelowBottom = hostMin.Z - elemMin.Z;
            // slope is the height difference between the element's ends; only elements level
            // within Tolerance are tested.
            double slope = Math.Abs(element.rvtStartPoint.Z - element.rvtEndPoint.Z);
            int count = 0;
            if (slope < Tolerance)
            {
                XYZArray outline = GetFloorOutline(host);
                XYZArray face = element.sectionBase.rvtContourFaceCoord;
                for (int i = 0; i < outline.Size; i++)
                {
                    if (REXGeomUtility.InsideObjectXY(face, outline[i]))
                        count++;
                }
                if (count == outline.Size)
                {
                    XYZ axis = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(host.rvtEndPoint, host.rvtStartPoint));
                    if ((bottomAboveTop < 0 || Math.Abs(bottomAboveTop) < LooseTolerance) && topAboveTop > 0)
                    {
                        count = 0;
                        for (int j = 0; j < face.Size; j++)
                        {
                            int next = j == face.Size - 1 ? 0 : j + 1;
                            XYZ edgeStart = new XYZ(face[j].X, face[j].Y, hostMin.Z);
                            XYZ edgeEnd = new XYZ(face[next].X, face[next].Y, hostMin.Z);
                            XYZ edgeDirection = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(edgeEnd, edgeStart));
                            double cosine = Math.Abs(REXGeomUtility.MultiplyScalar(axis, edgeDirection));
                            // An absolute cosine of 1 within Tolerance means the edge runs
                            // parallel to the host axis in either direction.
                            if (Math.Abs(cosine - 1) < Tolerance)
                            {
                                for (int k = 0; k < outline.Size; k++)
                                {
                                    if (REXGeomUtility.PointOnLine(edgeStart, edgeEnd, outline[k]))
                                        count++;
                                }
                            }
                            // count is not reset for each edge, so hits on separate parallel edges
                            // add up toward 2.
                            if (count >= 2)
                                return Features2.Tertiary;
                        }
                        // In the upper case, no match returns None at once; the lower case is not
                        // tried.
                        return Features2.None;
                    }
                    if ((hostBelowTop < 0 || Math.Abs(hostBelowTop) < LooseTolerance) && hostBelowBottom > 0)
                    {
                        count = 0;
                        for (int j = 0; j < face.Size; j++)
                        {
                            int next = j == face.Size - 1 ? 0 : j + 1;
                            XYZ edgeStart = new XYZ(face[j].X, face[j].Y, hostMax.Z);
                            XYZ edgeEnd = new XYZ(face[next].X, face[next].Y, hostMax.Z);
                            XYZ edgeDirection = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(edgeEnd, edgeStart));
                            double cosine = Math.Abs(REXGeomUtility.MultiplyScalar(axis, edgeDirection));
                            if (Math.Abs(cosine - 1) < Tolerance)
                            {
                                for (int k = 0; k < outline.Size; k++)
                                {
                                    XYZ vertex = new XYZ(outline[k].X, outline[k].Y, edgeStart.Z);
                                    if (REXGeomUtility.PointOnLine(edgeStart, edgeEnd, vertex))
                                        count++;
                                }
                            }
                            if (count >= 2)
                                return Features2.Secondary;
                        }
                    }
                }
            }
            return Features2.None;
        }
        /// <summary>
        /// Returns the point on the host axis that matches the element's middle. For two arcs it
        /// uses the ratio of angles, and for two lines the distance from the host start to the
        /// element midpoint over the host length. Mixed curve types give the origin.
        /// </summary>
        private XYZ GetProjectedMidPoint(REXElement host, REXElement element)
        {
            if (host.typeCurveObj == REXCurveType.Arc && element.typeCurveObj == REXCurveType.Arc)
            {
                REXElementArc elementArc = element as REXElementArc;
                REXElementArc hostArc = host as REXElementArc;
                double elemStartAngle = REXGeomUtility.AngleAlpha(elementArc.rvtCenterPoint, elementArc.rvtStartPoint);
                double elemEndAngle = REXGeomUtility.AngleAlpha(elementArc.rvtCenterPoint, elementArc.rvtEndPoint);
                double hostStartAngle = REXGeomUtility.AngleAlpha(hostArc.rvtCenterPoint, hostArc.rvtStartPoint);
                double hostEndAngle = REXGeomUtility.AngleAlpha(hostArc.rvtCenterPoint, hostArc.rvtEndPoint);
                double ratio = hostEndAngle - hostStartAngle;
                // Angle of the element's middle measured from the host's start angle. Example: a
                // host from 0 to 90 degrees and an element from 30 to 50 degrees give 40 / 90,
                // about 0.44 of the host chord.
                elemStartAngle = elemStartAngle - hostStartAngle + (elemEndAngle - elemStartAngle) / 2;
                if (ratio != 0)
                    ratio = elemStartAngle / ratio;

                XYZ axis = REXGeomUtility.SubXYZ(host.rvtEndPoint, host.rvtStartPoint);
                double length = REXGeomUtility.GetLength(axis);
                axis = REXGeomUtility.UnitVector(axis);
                XYZ offset = REXGeomUtility.MultiplyVector(axis, length * ratio);
                return REXGeomUtility.AddXYZ(host.rvtStartPoint, offset);
            }
            if (host.typeCurveObj == REXCurveType.Line && element.typeCurveObj == REXCurveType.Line)
            {
                XYZ middle = new XYZ(element.rvtStartPoint.X + (element.rvtEndPoint.X - element.rvtStartPoint.X) / 2,
                                     element.rvtStartPoint.Y + (element.rvtEndPoint.Y - element.rvtStartPoint.Y) / 2,
                                     element.rvtStartPoint.Z + (element.rvtEndPoint.Z - element.rvtStartPoint.Z) / 2);
                XYZ axis = REXGeomUtility.SubXYZ(host.rvtEndPoint, host.rvtStartPoint);
                XYZ toMiddle = REXGeomUtility.SubXYZ(middle, host.rvtStartPoint);
                double axisLength = REXGeomUtility.GetLength(axis);
                // Uses the straight distance to the midpoint rather than its projection on the
                // axis. Example: a host from 0 to 10 on X and a midpoint at (3, 4, 0) give
                // distance 5 and the point (5, 0, 0).
                double middleDistance = REXGeomUtility.GetLength(toMiddle);
                axis = REXGeomUtility.UnitVector(axis);
                double ratio = 0;
                if (axisLength != 0)
                    ratio = middleDistance / axisLength;

                XYZ offset = REXGeomUtility.MultiplyVector(axis, axisLength * ratio);
                return REXGeomUtility.AddXYZ(host.rvtStartPoint, offset);
            }
            return new XYZ(0, 0, 0);
        }
        /// <summary>
        /// For a Section host, builds a plan outline from the lowest vertices of its base face.
        /// Each is placed at the box minimum X on the start side and at the box maximum X on the
        /// end side, and the end side is appended in reverse to close the loop. Other hosts use
        /// their base face as it is.
        /// </summary>
        private XYZArray GetFloorOutline(REXElement host)
        {
            if (host.typeElement == REXElementType.Section)
            {
                XYZArray face = host.sectionBase.rvtContourFaceCoord;
                XYZArray startSide = new XYZArray();
                XYZArray endSide = new XYZArray();
                XYZ startCorner = new XYZ(host.rvtBox[0].X, host.rvtStartPoint.Y, host.rvtStartPoint.Z);
                XYZ endCorner = new XYZ(host.rvtBox[1].X, host.rvtEndPoint.Y, host.rvtEndPoint.Z);
                XYZArray faceBox = REXGeomUtility.GetBoundaryBox(face);
                XYZ lowest = faceBox[0];
                for (int i = 0; i < face.Size; i++)
                {
                    if (Math.Abs(lowest.Z - face[i].Z) < Tolerance)
                    {
                        startSide.Append(new XYZ(startCorner.X, face[i].Y, face[i].Z));
                        endSide.Append(new XYZ(endCorner.X, face[i].Y, face[i].Z));
                    }
                }
                XYZArray outline = new XYZArray();
                for (int i = 0; i < startSide.Size; i++)
                {
                    outline.Append(startSide[i]);
                }
                for (int i = startSide.Size - 1; i >= 0; i--)
                {
                    outline.Append(endSide[i]);
                }
                return outline;
            }
            return host.sectionBase.rvtContourFaceCoord;
        }
        /// <summary>
        /// Replaces each point by (X, Z, 0) in the given array, so the XY inside test works on an
        /// elevation.
        /// </summary>
        private void FlattenToXZ(XYZArray points)
        {
            for (int i = 0; i < points.Size; i++)
            {
                points[i] = new XYZ(points[i].X, points[i].Z, 0);
            }
        }
        /// <summary>
        /// The element's footprint is centred on point and spans half its contour box width each
        /// way. When that span covers the host start in X, the host start and its base face origin
        /// move to point; otherwise, if it covers the host end, the end moves there. Example: host
        /// start at x = 0, point at x = 0.1 and half width 0.2 span -0.1 to 0.3, so the start moves
        /// to x = 0.1.
        /// </summary>
        private void AdjustEndPoints(REXElement host, XYZArray contour, XYZ point)
        {
            XYZ start = host.rvtStartPoint;
            XYZ end = host.rvtEndPoint;
            XYZArray box = REXGeomUtility.GetBoundaryBox(contour);
            double halfWidth = (box[1].X - box[0].X) / 2;
            double left = point.X - halfWidth;
            double right = point.X + halfWidth;
            if ((left < start.X || Math.Abs(left - start.X) < Tolerance) && right > start.X - Tolerance)
            {
                start = new XYZ(point.X, point.Y, start.Z);
                XYZ origin = XyzExtensions.Copy(host.sectionBase.transformFace.Origin);
                host.sectionBase.transformFace.Origin = new XYZ(start.X, origin.Y, origin.Z);
                host.Set_StartPoint = start;
                return;
            }
            if (left < end.X + Tolerance && (right > end.X || Math.Abs(right - end.X) < Tolerance))
            {
                end = new XYZ(point.X, point.Y, end.Z);
                host.Set_EndPoint = end;
            }
        }
        /// <summary>
        /// -1 placeholders add no element, so a station holding only a host end adds an empty
        /// group. Every other index is cast back from the double stored in the positions array.
        /// </summary>
        private void AddSpacingGroup(SpacingLayout layout, List<double> indices, List<REXElement> elements, List<Features2> kinds)
        {
            List<REXElement> groupElements = new List<REXElement>();
            List<Features2> groupKinds = new List<Features2>();
            foreach (double value in indices)
            {
                if (value != -1)
                {
                    groupElements.Add(elements[(int)value]);
                    groupKinds.Add(kinds[(int)value]);
                }
            }
            layout.AddGroup(groupElements, groupKinds);
        }
        /// <summary>
        /// Wraps one hit as a group of its own, keeping groups and hits one to one.
        /// </summary>
        private void AddSingleGroup(ElementSectionSet analysis, REXElement element, Features2 kind)
        {
            List<REXElement> groupElements = new List<REXElement>();
            List<Features2> groupKinds = new List<Features2>();
            groupElements.Add(element);
            groupKinds.Add(kind);
            analysis.AddGroup(groupElements, groupKinds);
        }
        /// <summary>
        /// Valid indices run from 0 to Count - 1. With no entries every index fails, including 0.
        /// </summary>
        private bool CheckField(int indx)
        {
            int last = Entries.Count - 1;
            if (indx < 0 || indx > last)
                return false;

            return true;
        }
        /// <summary>
        /// The first call in a pass stores the entry as the reference and succeeds. Later entries
        /// must match its length within LooseTolerance and its section shapes, compared point by
        /// point after centring. Then the kind decides which analysis must also match.
        /// </summary>
        private bool CheckFieldInsideField(ElementEntry entry)
        {
            if (systemField == null)
            {
                systemField = entry;
                return true;
            }
            REXElement current = entry.RexElement;
            REXElement reference = systemField.RexElement;
            ElementSectionSet currentAnalysis = entry.Analysis;
            ElementSectionSet referenceAnalysis = systemField.Analysis;
            if (Math.Abs(current.Length - reference.Length) < LooseTolerance)
            {
                if (!CompareSections(current, reference, false))
                    return false;

                switch (ElementKind)
                {
                    // Running also needs matching section boxes, on top of the shape match above.
                    case StatusCode.Running:
                    {
                        bool sameLayout = CompareSpacingLayouts(currentAnalysis, referenceAnalysis);
                        bool sameShape = CompareSections(current, reference, true);
                        return sameLayout && sameShape;
                    }
                    // Kinds that use spacing layouts compare spacings and groups; the others
                    // compare their single groups.
                    case StatusCode.Failed:
                    case StatusCode.Queued:
                    case StatusCode.Waiting:
                        return CompareSpacingLayouts(currentAnalysis, referenceAnalysis);
                    case StatusCode.Paused:
                    case StatusCode.Retrying:
                    case StatusCode.Skipped:
                    case StatusCode.TimedOut:
                    case StatusCode.Succeeded:
                    case StatusCode.Cancelled:
                        return CompareSectionSets(currentAnalysis, referenceAnalysis);
                    default:
                        return false;
                }
            }
            return false;
        }
        /// <summary>
        /// Layouts match when the group and spacing counts agree and the spacing positions, group
        /// widths and group sides agree, either in order or mirrored, so an element placed in
        /// reverse still matches. The spacing check and the group check each pick their direction
        /// separately. An analysis that is not a layout never matches.
        /// </summary>
        private bool CompareSpacingLayouts(ElementSectionSet first, ElementSectionSet second)
        {
            SpacingLayout firstLayout = first as SpacingLayout;
            SpacingLayout secondLayout = second as SpacingLayout;
            if (firstLayout == null || secondLayout == null)
                return false;

            if (firstLayout.GetGroupCount() != secondLayout.GetGroupCount() || firstLayout.CountSpacings() != secondLayout.CountSpacings())
                return false;

            bool differs = false;
            for (int i = 0; i < firstLayout.CountSpacings(); i++)
            {
                if (Math.Abs(firstLayout.GetSpacingPosition(i) - secondLayout.GetSpacingPosition(i)) > LooseTolerance)
                {
                    differs = true;
                    break;
                }
            }
            if (differs)
            {
                for (int i = 0; i < firstLayout.CountSpacings(); i++)
                {
                    // Example: spacings 1, 2, 3 against 3, 2, 1 differ in order but match
                    // mirrored.
                    int mirrored = secondLayout.CountSpacings() - 1 - i;
                    if (Math.Abs(firstLayout.GetSpacingPosition(i) - secondLayout.GetSpacingPosition(mirrored)) > LooseTolerance)
                        return false;
                }
            }

            differs = false;
            for (int i = 0; i < firstLayout.GetGroupCount(); i++)
            {
                if (Math.Abs(firstLayout.GetGroupWidth(i) - secondLayout.GetGroupWidth(i)) > LooseTolerance || firstLayout.GetGroupSide(i) != secondLayout.GetGroupSide(i))
                {
                    differs = true;
                    break;
                }
            }
            if (differs)
            {
                for (int i = 0; i < firstLayout.GetGroupCount(); i++)
                {
                    int mirrored = secondLayout.GetGroupCount() - 1 - i;
                    if (Math.Abs(firstLayout.GetGroupWidth(i) - secondLayout.GetGroupWidth(mirrored)) > LooseTolerance || firstLayout.GetGroupSide(i) != secondLayout.GetGroupSide(mirrored))
                        return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Finds the first group of the second set whose element matches the first group of the
        /// first set by box, then compares every group under that rotation. If none matches, shift
        /// stays 0 and the plain order is compared. A group of kind 0 counts as no element, and two
        /// such groups match.
        /// </summary>
        private bool CompareSectionSets(ElementSectionSet first, ElementSectionSet second)
        {
            if (first == null || second == null)
                return false;

            if (first.GetGroupCount() != second.GetGroupCount())
                return false;

            if (first.GetGroupCount() != 0)
            {
                int shift = 0;
                REXElement firstElement = null;
                REXElement secondElement = null;
                if (first.GetGroupKind(0) != 0)
                    firstElement = first.GetFirstElement(0);

                for (int i = 0; i < first.GetGroupCount(); i++)
                {
                    secondElement = null;
                    if (second.GetGroupKind(i) != 0)
                        secondElement = second.GetFirstElement(i);

                    if (CompareSections(firstElement, secondElement, true))
                    {
                        shift = i;
                        break;
                    }
                }
                for (int i = 0; i < first.GetGroupCount(); i++)
                {
                    firstElement = null;
                    secondElement = null;
                    // j is shift + i passed through GetIndxSect with the second set's group count.
                    int j = REXGeomUtilityBase.GetIndxSect(second.GetGroupCount(), shift + i);
                    if (first.GetGroupKind(i) != 0)
                        firstElement = first.GetFirstElement(i);
                    if (second.GetGroupKind(j) != 0)
                        secondElement = second.GetFirstElement(j);

                    if (!CompareSections(firstElement, secondElement, true))
                        return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Compares base, long, top and width cuts in that order. Two null elements match, and a
        /// single null does not.
        /// </summary>
        private bool CompareSections(REXElement first, REXElement second, bool byBox)
        {
            if (first != null && second != null)
            {
                if (!CompareSectionPair(first.sectionBase, second.sectionBase, byBox))
                    return false;
                if (!CompareSectionPair(first.sectionLong, second.sectionLong, byBox))
                    return false;
                if (!CompareSectionPair(first.sectionTop, second.sectionTop, byBox))
                    return false;
                if (!CompareSectionPair(first.sectionWidth, second.sectionWidth, byBox))
                    return false;

                return true;
            }
            if (first == null && second == null)
                return true;

            return false;
        }
        /// <summary>
        /// A non-circular cut must share its type with the other, then match either point by point
        /// (byBox false) or by bounding box corners. Circular cuts compare only their radius within
        /// LooseTolerance. A null first cut counts as equal.
        /// </summary>
        private bool CompareSectionPair(ParamSection first, ParamSection second, bool byBox)
        {
            if (first != null && first.type != REXSectionType.СirСle)
            {
                XYZArray firstFace = first.rvtContourFaceCoord;
                XYZArray secondFace = second.rvtContourFaceCoord;
                if (first.type != second.type)
                    return false;

                if (!byBox)
                    return CompareContoursShape(firstFace, secondFace);

                return CompareContourBoxes(firstFace, secondFace);
            }
            if (first != null && Math.Abs(first.Dimens.rad - second.Dimens.rad) > LooseTolerance)
                return false;

            return true;
        }
        /// <summary>
        /// Centres both contours on their box centres, finds the vertex of the second that matches
        /// the first vertex of the first, then walks forward and, if that fails, backward. Contours
        /// that are null, empty or of different sizes are not compared and give true.
        /// </summary>
        private bool CompareContoursShape(XYZArray first, XYZArray second)
        {
            if (first != null && second != null && first.Size == second.Size && first.Size != 0)
            {
                int start = 0;
                XYZArray firstBox = REXGeomUtility.GetBoundaryBox(first);
                XYZArray secondBox = REXGeomUtility.GetBoundaryBox(second);
                XYZ firstCenter = new XYZ(firstBox[0].X + (firstBox[1].X - firstBox[0].X) / 2,
                                          firstBox[0].Y + (firstBox[1].Y - firstBox[0].Y) / 2,
                                          firstBox[0].Z + (firstBox[1].Z - firstBox[0].Z) / 2);
                XYZ secondCenter = new XYZ(secondBox[0].X + (secondBox[1].X - secondBox[0].X) / 2,
                                           secondBox[0].Y + (secondBox[1].Y - secondBox[0].Y) / 2,
                                           secondBox[0].Z + (secondBox[1].Z - secondBox[0].Z) / 2);
                XYZ firstPoint = new XYZ(first[0].X - firstCenter.X, first[0].Y - firstCenter.Y, first[0].Z - firstCenter.Z);
                // If no vertex matches, start stays 0 and both walks begin at the second contour's
                // first vertex.
                for (int i = 0; i < second.Size; i++)
                {
                    XYZ candidate = new XYZ(second[i].X - secondCenter.X, second[i].Y - secondCenter.Y, second[i].Z - secondCenter.Z);
                    if (REXGeomUtility.CheckTheSamePoint(firstPoint, candidate))
                    {
                        start = i;
                        break;
                    }
                }
                if (!CompareContoursFrom(first, second, firstCenter, secondCenter, start, 1))
                    return CompareContoursFrom(first, second, firstCenter, secondCenter, start, -1);
            }
            return true;
        }
        /// <summary>
        /// Steps through the second contour from start in the direction step (+1 or -1), with
        /// indices passed through GetIndxSect, and stops at the first vertex pair that differs.
        /// </summary>
        private bool CompareContoursFrom(XYZArray first, XYZArray second, XYZ firstCenter, XYZ secondCenter, int start, int step)
        {
            for (int i = 0; i < first.Size; i++)
            {
                int j = REXGeomUtilityBase.GetIndxSect(second.Size, start + i * step);
                XYZ firstPoint = new XYZ(first[i].X - firstCenter.X, first[i].Y - firstCenter.Y, first[i].Z - firstCenter.Z);
                XYZ secondPoint = new XYZ(second[j].X - secondCenter.X, second[j].Y - secondCenter.Y, second[j].Z - secondCenter.Z);
                if (!REXGeomUtility.CheckTheSamePoint(firstPoint, secondPoint))
                    return false;
            }
            return true;
        }
        /// <summary>
        /// Compares only the minimum and maximum corners of each contour's box; a null contour
        /// gives true.
        /// </summary>
        private bool CompareContourBoxes(XYZArray first, XYZArray second)
        {
            if (first != null && second != null)
            {
                XYZArray firstBox = REXGeomUtility.GetBoundaryBox(first);
                XYZArray secondBox = REXGeomUtility.GetBoundaryBox(second);
                if (!REXGeomUtility.CheckTheSamePoint(firstBox[0], secondBox[0]))
                    return false;
                if (!REXGeomUtility.CheckTheSamePoint(firstBox[1], secondBox[1]))
                    return false;
            }
            return true;
        }
        /// <summary>
        /// Converts the element and adds it only when conversion succeeded and the element passes
        /// the section test for the current kind. The second argument is false only for Succeeded.
        /// The new entry starts with an empty section set, which validation replaces.
        /// </summary>
        private bool AddToField(Element elem)
        {
            ElementEntry entry = new ElementEntry();
            bool sorted = ElementKind != StatusCode.Succeeded;
            entry.RexElement = Analyser.GetElemConcrete(elem, sorted);
            entry.Analysis = new ElementSectionSet(entry.RexElement);
            if (entry.RexElement == null || elem == null || !IsOkSseField(entry.RexElement))
                return false;

            Entries.Add(entry);
            return true;
        }
        /// <summary>
        /// Reads a numeric built-in parameter and converts it with BaseSectionChar; a null element
        /// gives 0.
        /// </summary>
        private double GetConvertedParameter(Element elem, BuiltInParameter parameter)
        {
            if (elem != null)
            {
                return RebarMaterialHelper.BaseSectionChar(ThisContext, REXGeomUtility.GetParameterDbl(elem, parameter));
            }
            return 0;
        }
        private double GetBaseOffset(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001357));
        }
        private double GetTopOffset(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001358));
        }
        private double GetFieldPrimaryValue(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001571));
        }
        private double GetFieldSecondaryValue(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001572));
        }
        private double GetHostOffset(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001364));
        }
        private double GetWallBaseOffset(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001108));
        }
        private double GetWallTopOffset(Element elem)
        {
            return GetConvertedParameter(elem, (BuiltInParameter)(-1001109));
        }
        /// <summary>
        /// Looks up the level whose id is stored in the given parameter. A missing id or one that
        /// is not a level gives null, so the name helpers return an empty string and the elevation
        /// helpers 0.
        /// </summary>
        private Level FindLevel(Element elem, BuiltInParameter parameter)
        {
            if (elem != null)
            {
                ElementId levelId = REXGeomUtility.GetParameterId(elem, parameter);
                return CommandData.Application.ActiveUIDocument.Document.get_Element(levelId) as Level;
            }
            return null;
        }
        private string GetBaseLevelName(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001350));
            if (level != null)
                return level.Name;

            return "";
        }
        /// <summary>
        /// The elevation is converted with BaseSectionChar, the same conversion used for the
        /// offsets, so the two can be added.
        /// </summary>
        private double GetBaseLevelElevation(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001350));
            if (level != null)
                return RebarMaterialHelper.BaseSectionChar(ThisContext, level.Elevation);

            return 0;
        }
        private string GetTopLevelName(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001351));
            if (level != null)
                return level.Name;

            return "";
        }
        private double GetTopLevelElevation(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001351));
            if (level != null)
                return RebarMaterialHelper.BaseSectionChar(ThisContext, level.Elevation);

            return 0;
        }
        private string GetReferenceLevelName(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001352));
            if (level != null)
                return level.Name;

            return "";
        }
        private string GetWallBaseLevelName(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001107));
            if (level != null)
                return level.Name;

            return "";
        }
        private string GetWallTopLevelName(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001103));
            if (level != null)
                return level.Name;

            return "";
        }
        private string GetFieldLevelName(Element elem)
        {
            Level level = FindLevel(elem, (BuiltInParameter)(-1001383));
            if (level != null)
                return level.Name;

            return "";
        }
        /// <summary>
        /// Each option flag selects one cover parameter, and an unlisted option falls to a default
        /// parameter. Option 0 reaches that default but is never looked up, so it gives an empty
        /// name.
        /// </summary>
        private string GetCoverTypeName(Element elem, Options2 option)
        {
            if (elem != null)
            {
                ElementId coverId;
                switch (option)
                {
                    case Options2.Flag2:
                        coverId = REXGeomUtility.GetParameterId(elem, (BuiltInParameter)(-1013437));
                        break;
                    case Options2.Flag4:
                        coverId = REXGeomUtility.GetParameterId(elem, (BuiltInParameter)(-1013439));
                        break;
                    case Options2.Flag8:
                        coverId = REXGeomUtility.GetParameterId(elem, (BuiltInParameter)(-1013438));
                        break;
                    case Options2.Flag16:
                        coverId = REXGeomUtility.GetParameterId(elem, (BuiltInParameter)(-1013435));
                        break;
                    case Options2.Flag32:
                        coverId = REXGeomUtility.GetParameterId(elem, (BuiltInParameter)(-1013436));
                        break;
                    default:
                        coverId = REXGeomUtility.GetParameterId(elem, (BuiltInParameter)(-1013440));
                        break;
                }

                RebarCoverType coverType = null;
                if (option != 0)
                    coverType = CommandData.Application.ActiveUIDocument.Document.get_Element(coverId) as RebarCoverType;

                if (coverType != null)
                    return coverType.Name;
            }
            return "";
        }
        /// <summary>
        /// Refills both caches from the document: the materials that are concrete materials, and
        /// every non-null rebar cover type. Anything added by earlier create calls is read again
        /// from the document.
        /// </summary>
        private void SelectConcreteMaterialsRebarCoverTypeInRevitElems()
        {
            ConcreteMaterials.Clear();
            CoverTypes.Clear();
            Autodesk.Revit.DB.Materials materials = RevitDocument.Settings.Materials;
            foreach (Material item in materials)
            {
                MaterialConcrete materialConcrete = item as MaterialConcrete;
                if (materialConcrete != null)
                {
                    ConcreteMaterials.Add(materialConcrete);
                }
            }
            RebarCoverTypeSet rebarCoverTypeSet = RevitDocument.RebarCoverTypes;
            foreach (RebarCoverType item2 in rebarCoverTypeSet)
            {
                if (item2 != null)
                {
                    CoverTypes.Add(item2);
                }
            }
        }
        /// <summary>
        /// Works on a copy, so the caller's MaterialData keeps its units. The copy is converted
        /// with SetNameUnit and compared with ==, in the order of the cache, against the parameters
        /// read from each cached material. Without a match a new material is created under a name
        /// made unique by CheckNameConcreteMaterial, and it is cached.
        /// </summary>
        private MaterialConcrete GetConcreteMaterial(MaterialData material)
        {
            MaterialData material2 = new MaterialData(material);

            SetNameUnit(material2);

            MaterialConcrete item;
            foreach (MaterialConcrete materialConcrete in ConcreteMaterials)
            {
                MaterialData existing = RebarMaterialHelper.ReadMaterialParamsFromMaterial(materialConcrete) as MaterialData;
                if (existing == material2)
                {
                    item = materialConcrete;
                    return item;
                }
            }

            material2.SetName(CheckNameConcreteMaterial(material2.GetName()));
            item = (RebarMaterialHelper.CreateMaterial(RevitDocument, material2) as MaterialConcrete);

            this.ConcreteMaterials.Add(item);
            return item;
        }
        /// <summary>
        /// Returns null when the cover is null or no cover types are cached. Otherwise it converts
        /// the distance with InterfaceSectionChar and returns the first cached type whose distance
        /// matches within Tolerance, and, when the cover has a name, whose name starts with that
        /// name. Without a match the last cached type is duplicated with a unique name and the
        /// converted distance, and the duplicate is cached when it is created.
        /// </summary>
        public RebarCoverType FindOrCreateCoverType(CoverDistance cover)
        {
            if (CoverTypes.Count > 0)
            {
                if (!ReferenceEquals(cover, null))
                {
                    CoverDistance converted = new CoverDistance(cover);
                    converted.Distance = RebarMaterialHelper.InterfaceSectionChar(ThisContext, converted.Distance);
                    // The name test uses the caller's cover, which the conversion above does not
                    // change.
                    if (cover.GetValue() != "")
                    {
                        for (int index = 0; index < CoverTypes.Count; index++)
                        {
                            RebarCoverType rebarCoverType = CoverTypes[index];
                            string name = rebarCoverType.Name;
                            if (name.StartsWith(cover.GetValue()) && Math.Abs(rebarCoverType.CoverDistance - converted.Distance) < Tolerance)
                            {
                                return rebarCoverType;
                            }
                        }
                    }
                    else
                    {
                        for (int index = 0; index < CoverTypes.Count; index++)
                        {
                            RebarCoverType rebarCoverType = CoverTypes[index];
                            if (Math.Abs(rebarCoverType.CoverDistance - converted.Distance) < Tolerance)
                            {
                                return rebarCoverType;
                            }
                        }
                    }
                    RebarCoverType rebarCoverType2 = CoverTypes[CoverTypes.Count - 1];
                    // Example: with types named "C30" and "C30(1)" cached, a request named "C30"
                    // gets the name "C30(2)".
                    converted.SetValue(CheckNameRebarCoverType(converted.GetValue()));
                    rebarCoverType2 = RebarMaterialHelper.DuplicateCoverType(rebarCoverType2, converted);
                    if (rebarCoverType2 != null)
                    {
                        CoverTypes.Add(rebarCoverType2);
                    }
                    // This can be null when duplication fails, and callers then pass null on to
                    // SetCoverTypes.
                    return rebarCoverType2;
                }
            }
            return null;
        }
        /// <summary>
        /// Appends "(n)" with a rising n and restarts the scan after each clash, so the result
        /// differs from every cached material name. An empty cache returns the name unchanged.
        /// Example: "C25" with "C25" and "C25(1)" cached gives "C25(2)".
        /// </summary>
        private string CheckNameConcreteMaterial(string name_material)
        {
            int indx = 0;
            int type_similarities = 0;
            string text_for_transform = name_material;
            while (indx < ConcreteMaterials.Count)
            {
                if (ConcreteMaterials[indx].Name == text_for_transform)
                {
                    type_similarities++;

                    string[] value = new string[]
                    {
                        name_material,
                        "(",
                        type_similarities.ToString(),
                        ")"
                    };
                    text_for_transform = REXGeomUtilityBase.ConnectString(value);
                    // Setting indx to -1 makes the following increment restart the scan at 0 with
                    // the new candidate name.
                    indx = -1;
                }
                indx++;
            }

            return text_for_transform;
        }
        /// <summary>
        /// Same naming scheme for cover types. The do-while reads CoverTypes[0] before testing the
        /// count, which holds because its only caller runs it when the cache is not empty.
        /// </summary>
        private string CheckNameRebarCoverType(string name_type)
        {
            int indx = 0;
            int type_similarities = 0;
            string text_for_transform = name_type;
            do
            {
                if (CoverTypes[indx].Name == text_for_transform)
                {
                    type_similarities++;

                    string[] value = new string[]
                    {
                        name_type,
                        "(",
                        type_similarities.ToString(),
                        ")"
                    };
                    text_for_transform = REXGeomUtilityBase.ConnectString(value);
                    indx = -1;
                }
                indx++;
            }
            while (indx < CoverTypes.Count);

            return text_for_transform;
        }
        /// <summary>
        /// Converts height, width and depth with the stress conversion, and density and thermal
        /// expansion with their own conversions, all in the Interface* direction. It is applied to
        /// the copy before comparison and creation.
        /// </summary>
        private void SetNameUnit(MaterialData material)
        {
            if (material != null)
            {
                material.height = RebarMaterialHelper.InterfaceStress(ThisContext, material.height);
                material.width = RebarMaterialHelper.InterfaceStress(ThisContext, material.width);
                material.depth = RebarMaterialHelper.InterfaceStress(ThisContext, material.depth);

                material.SetDensity(RebarMaterialHelper.InterfaceForceDistVol(ThisContext, material.GetDensity()));
                material.SetThermalExpansion(RebarMaterialHelper.InterfaceTemperature(ThisContext, material.GetThermalExpansion()));
            }
        }
        /// <summary>
        /// Counterpart of SetNameUnit using the Base* conversions; GetMaterialSpec applies it to
        /// parameters read from an element's material.
        /// </summary>
        private void SetNameUnit2(MaterialData material)
        {
            if (material != null)
            {
                material.height = RebarMaterialHelper.BaseStress(ThisContext, material.height);
                material.width = RebarMaterialHelper.BaseStress(ThisContext, material.width);
                material.depth = RebarMaterialHelper.BaseStress(ThisContext, material.depth);

                material.SetDensity(RebarMaterialHelper.BaseForceDistVol(ThisContext, material.GetDensity()));
                material.SetThermalExpansion(RebarMaterialHelper.BaseTemperature(ThisContext, material.GetThermalExpansion()));
            }
        }
    }
}

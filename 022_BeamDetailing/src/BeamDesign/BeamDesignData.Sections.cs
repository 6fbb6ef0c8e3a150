/*
 * Looks up entries in the design's `Results` database and builds records from them. Hooks
 * (connections) are found by exact name, by an angle read from the name, or by a default index.
 * Cover types (joints) and bars (sections) are matched by name. `BuildResults` turns the enabled
 * `Anchorage` loads and nodes into `Descriptor` entries in `Calculations`. The nested models
 * `ExtraSpanData`, `SectionData` and `MountingPartsData` each pair `Setup`/`Reset` with a
 * `Serialize`/`Deserialize` that must read back in the order it writes, and `SectionData.Reset`
 * re-resolves bar and hook references before clamping its lengths.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BarGroups;
using BarItems;
using CoverTypes;
using CurvedShapes;
using DetailModels;
using RebarHooks;
using RebarMaterials;

namespace BeamDesign
{
    internal partial class BeamDesignData : REX.Common.REXData
    {
        /// <summary>
        /// Picks a hook for a name in a fixed order: an exact name match, then the first hook whose
        /// angle matches the angle read from the name, then `idDefault`, then an angled fallback,
        /// then index 0.
        /// </summary>
        public HookItem FindSection(string reinforceTypeName, int idDefault)
        {
            // Exact, case-sensitive match over all connections; -1 when no name is equal.
            int index = FindSectionIndex(reinforceTypeName);
            if (reinforceTypeName.Length > 0 && index == -1)
            {
                // An empty name skips the angle search. A name such as "Hook 135" with no exact
                // match gives 3π/4 here and returns the first connection at that angle within
                // 1e-5. A name with none of the three numbers gives 0, which can match a straight
                // hook.
                double angleResearch = ParseAngle(reinforceTypeName);
                for (int i = 0; i < Results.ConnectionCount(); i++)
                {
                    if (Math.Abs(angleResearch - Results.GetConnection(i).GetAngle()) < 1E-05)
                    {
                        return Results.GetConnection(i);
                    }
                }
            }
            // `indexAngled` starts at the first connection with any non-zero angle, but moves to a
            // connection whose angle falls in the closed range π/2..π and also lies within 1e-5 of
            // `angleReferenceMax`; the loop stops at that one.
            int indexAngled = -1;
            double angleReference = Math.PI / 2;
            double angleReferencePi = Math.PI;
            // This value lies within the 1e-5 tolerance of the angle `ParseAngle` returns for
            // "135", so either can be compared against it.
            double angleReferenceMax = 2.3561944960828307;
            for (int i = 0; i < Results.ConnectionCount(); i++)
            {
                double angleCurrent = Results.GetConnection(i).GetAngle();
                if (indexAngled == -1 && angleCurrent != 0)
                {
                    indexAngled = i;
                }

                // The range test keeps its two ends through the tolerance checks, so angles of
                // exactly π/2 or π pass; only then is the closer check against `angleReferenceMax`
                // made.
                if (angleReference < angleCurrent && angleCurrent < angleReferencePi || Math.Abs(angleReference - angleCurrent) < 1E-05 || Math.Abs(angleReferencePi - angleCurrent) < 1E-05)
                {
                    if (Math.Abs(angleReferenceMax - angleCurrent) < 1E-05)
                    {
                        indexAngled = i; break;
                    }
                }
            }

            int indexIntern = FindSectionIndex(reinforceTypeName);
            // When the name is not found, the caller's `idDefault` is used as given; a negative
            // default passes control to the angled fallback below.
            indexIntern = -1 == indexIntern ? idDefault : indexIntern;
            if (indexIntern < 0)
            {
                indexIntern = indexAngled;
            }
            // Reached when no connection has a non-zero angle and no usable default was given, so
            // the first connection is returned.
            if (indexIntern < 0)
            {
                indexIntern = 0;
            }

            return Results.GetConnection(indexIntern);
        }


        /// <summary>
        /// Reads the angle only from the substrings "90", "135" and "180", tested in that order, so
        /// "90/180" yields π/2. Any other text yields 0.
        /// </summary>
        public double ParseAngle(string reinforceTypeName)
        {
            string fString = reinforceTypeName.Trim();
            if (fString.Contains("90"))
                return Math.PI / 2;
            if (fString.Contains("135"))
                return Math.PI / 2 + Math.PI / 4;
            if (fString.Contains("180"))
                return Math.PI;
            return 0.00;
        }

        /// <summary>
        /// Finds a cover type by exact name. If there is none, it falls back to `idDefault`, and it
        /// returns null rather than indexing out of range when that index is negative or at least
        /// `JointCount()`.
        /// </summary>
        public CoverTypeInfo FindLayerByName(string stirrupTypeName, int idDefault)
        {
            int index = FindLayerIndex(stirrupTypeName);
            index = -1 == index ? idDefault : index;
            if (index >= Results.JointCount() || index < 0)
                return null;
            return Results.GetJoint(index);
        }


        /// <summary>
        /// Returns the index of the bar whose name matches `diamName`, first exactly and then by
        /// containment, or -1.
        /// </summary>
        public int FindSupportIndex(string diamName)
        {
            // Names longer than 7 characters that contain '-' are cut at the first dash, so
            // "HA12-top" becomes "HA12". Shorter names are kept whole even with a dash.
            if (diamName.Length > 7)
            {
                if (diamName.Contains("-"))
                {
                    diamName = diamName.Substring(0, diamName.IndexOf("-"));
                }
            }

            // The first exact match in list order wins.
            for (int i = 0; i < Results.SectionCount(); i++)
            {
                BarItem gc = Results.GetSection(i);
                if (diamName == gc.GetName())
                    return i;
            }

            // The containment search runs from the last section backwards, so among several
            // contained names the later entry wins. With sections "HA1" and "HA12" and the input
            // "HA12x", index 1 is returned.
            for (int i = Results.SectionCount() - 1; i >= 0; i--)
            {
                BarItem gc = Results.GetSection(i);
                if (diamName.Contains(gc.GetName()))
                    return i;
            }
            return -1;
        }


        /// <summary>
        /// Linear scan returning the first connection whose name is equal, ordinal and
        /// case-sensitive; `FindSection` relies on -1 meaning "not found".
        /// </summary>
        public int FindSectionIndex(string diamName)
        {
            for (int i = 0; i < Results.ConnectionCount(); i++)
            {
                HookItem gd = Results.GetConnection(i);
                if (diamName == gd.GetName())
                    return i;
            }

            return -1;
        }


        /// <summary>
        /// Same first-match scan over the joints (cover types); `FindLayerByName` treats -1 as "use
        /// the default index".
        /// </summary>
        public int FindLayerIndex(string plateName)
        {
            for (int i = 0; i < Results.JointCount(); i++)
            {
                CoverTypeInfo ge = Results.GetJoint(i);
                if (plateName == ge.GetName())
                    return i;
            }
            return -1;
        }

        /// <summary>
        /// Exposes `MinimumRatio` directly; no scaling is applied here.
        /// </summary>
        public double ScaleFactor()
        {
            return MinimumRatio;
        }

        /// <summary>
        /// "Locked" is read from and written to the `RequiresRecalc` flag, so both accessors share
        /// that one field.
        /// </summary>
        public bool GetLocked()
        {
            return RequiresRecalc;
        }

        public void SetLocked(bool a)
        {
            RequiresRecalc = a;
        }

        /// <summary>
        /// Rebuilds the combo box from the given cover types, with one item per entry in list order
        /// so item index equals list index. It returns true only when an entry equal to
        /// `selectedPlate` was selected.
        /// </summary>
        public bool FillUnitComboBox(Autodesk.REX.Controls.REXComboBox ctrlComboBox,
            System.Collections.ObjectModel.ReadOnlyCollection<CoverTypeInfo> aPlatesInDatabase,
            CoverTypeInfo selectedPlate)
        {
            bool result = false;
            if (aPlatesInDatabase != null && ctrlComboBox != null)
            {
                // Items are cleared only when both arguments are non-null; otherwise the combo box
                // is left as it was and false is returned.
                ctrlComboBox.Items.Clear();
                if (aPlatesInDatabase.Count > 0)
                {
                    for (int i = 0; i < aPlatesInDatabase.Count; i++)
                    {
                        // The item text is the name followed by the cover converted from base
                        // units to display text, in angle brackets.
                        string adTmp = ThisExtension.Units.DisplayTextFromBase(aPlatesInDatabase[i].Cover, REX.Common.REXUnits.EnumUnits.Dimensions_CoverChar, 1, true);
                        ctrlComboBox.Items.Add(aPlatesInDatabase[i].GetName() + " <" + adTmp + ">");

                        if (selectedPlate != null)
                        {
                            // Both cover (exact double equality) and name must match. If several
                            // entries match, the last one stays selected.
                            if (selectedPlate.Cover == aPlatesInDatabase[i].Cover && selectedPlate.GetName() == aPlatesInDatabase[i].GetName())
                            {
                                ctrlComboBox.SelectedIndex = i;
                                result = true;
                            }
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Adds one `Descriptor` per `Anchorage` load and per node to `Calculations.Entries`,
        /// creating the cache first if needed. It returns false without adding anything when
        /// `Anchorage` is null or not enabled.
        /// </summary>
        public bool BuildResults(string strChpName, string strMbrName)
        {
            if (Calculations == null)
            {
                Calculations = new CalculationCache();
            }

            // Entries are appended to whatever the cache already holds; nothing here clears it
            // first.
            if (Anchorage != null && Anchorage.IsEnabled())
            {
                if (Anchorage.GetLoads().Count > 0)
                {
                    for (int i = 0; i < Anchorage.GetLoads().Count; i++)
                    {
                        CurvedRebarShape Ltmpbar = Anchorage.GetLoads()[i];
                        Descriptor tmpReinfFormExportBar = new Descriptor();
                        tmpReinfFormExportBar.Value = Ltmpbar.Mark;
                        tmpReinfFormExportBar.Label = strChpName;

                        tmpReinfFormExportBar.Scale = Ltmpbar.GetBarInfo().Diameter;
                        // The default category is the diameter times 1000 as text (a diameter of
                        // 0.5 gives "500"). It is replaced below by a bar name when a database bar
                        // matches.
                        double phi = Ltmpbar.GetBarInfo().Diameter * 1000;
                        tmpReinfFormExportBar.Category = phi.ToString();

                        string shapeNameInternal = Ltmpbar.GetBarInfo().ShapeName;
                        double diameterInternal = Ltmpbar.GetBarInfo().Diameter;
                        // A bar matches when its diameter is within 1e-3 of the load's and one of
                        // its materials has the same shape name. The `break` leaves only the
                        // material loop, so the last matching bar in the list sets the category.
                        foreach (BarItem gc in Results.GetSections())
                        {
                            if (Math.Abs(gc.GetDiameter() - diameterInternal) < 1E-3)
                            {
                                foreach (MaterialItem sh in gc.GetMaterials())
                                {
                                    if (sh.GetShape().GetName() == shapeNameInternal)
                                    {
                                        tmpReinfFormExportBar.Category = gc.GetName();
                                        break;
                                    }
                                }
                            }
                        }
                        tmpReinfFormExportBar.Key = shapeNameInternal;

                        // Support i pairs with load i by position; a missing or empty support
                        // gives a priority of 1 and a weight of 0.
                        if (i < Anchorage.GetSupports().Count && Anchorage.GetSupports()[i] != null && Anchorage.GetSupports()[i].GetCount() > 0)
                        {
                            BarGroup[] aPiles = Anchorage.GetSupports()[i].GetGroups();
                            // Priority adds up the quantities of the support's groups, while the
                            // weight is taken from the first group only.
                            for (int j = 0; j < Anchorage.GetSupports()[i].GetCount(); j++)
                            {
                                tmpReinfFormExportBar.Priority += aPiles[j].Quantity;
                            }
                            tmpReinfFormExportBar.Weight = aPiles[0].Weight;
                        }
                        else
                        {
                            tmpReinfFormExportBar.Priority = 1;
                            tmpReinfFormExportBar.Weight = 0;
                        }
                        Calculations.Entries.Add(tmpReinfFormExportBar);
                    }
                }

                // Nodes follow the same steps as loads, but take `strMbrName` as their label and
                // pair node i with element i.
                if (Anchorage.GetNodes().Count > 0)
                {
                    for (int i = 0; i < Anchorage.GetNodes().Count; i++)
                    {
                        DetailInfo Ltmpbar = Anchorage.GetNodes()[i];
                        Descriptor tmpReinfFormExportBar = new Descriptor();
                        tmpReinfFormExportBar.Value = Ltmpbar.Mark;
                        tmpReinfFormExportBar.Label = strMbrName;

                        tmpReinfFormExportBar.Scale = Ltmpbar.GetBarInfo().Diameter;
                        double phi = Ltmpbar.GetBarInfo().Diameter * 1000;
                        tmpReinfFormExportBar.Category = phi.ToString();

                        string aShapeName = Ltmpbar.GetBarInfo().ShapeName;
                        double diameterInternal = Ltmpbar.GetBarInfo().Diameter;
                        foreach (BarItem gc in Results.GetSections())
                        {
                            if (Math.Abs(gc.GetDiameter() - diameterInternal) < 1E-3)
                            {
                                foreach (MaterialItem sh in gc.GetMaterials())
                                {
                                    if (sh.GetShape().GetName() == aShapeName)
                                    {
                                        tmpReinfFormExportBar.Category = gc.GetName();
                                        break;
                                    }
                                }
                            }
                        }
                        tmpReinfFormExportBar.Key = aShapeName;

                        // The element list is indexed by the node's position, with the same
                        // quantity sum and first-group weight as for supports.
                        if (Anchorage.GetElements()[i] != null && Anchorage.GetElements()[i].GetCount() > 0)
                        {
                            BarGroup[] aPiles = Anchorage.GetElements()[i].GetGroups();
                            for (int j = 0; j < Anchorage.GetElements()[i].GetCount(); j++)
                            {
                                tmpReinfFormExportBar.Priority += aPiles[j].Quantity;
                            }
                            tmpReinfFormExportBar.Weight = aPiles[0].Weight;
                        }
                        else
                        {
                            tmpReinfFormExportBar.Priority = 1;
                            tmpReinfFormExportBar.Weight = 0;
                        }
                        Calculations.Entries.Add(tmpReinfFormExportBar);
                    }
                }
                // True means `Anchorage` was enabled, even when it had no loads or nodes to add.
                return true;
            }

            return false;
        }

        /// <summary>
        /// Holds the reinforcement areas of a span. Areas are made by a factory chosen from the
        /// span's section type, so `Reset` or `Deserialize` must run before `Generate`, `FindMatch`
        /// or loading areas.
        /// </summary>
        public class ExtraSpanData : IBeamModel
        {
            public List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea> ReinfAreas;

            private BeamDesignData owner;
            /// <summary>
            /// Read from the owner's span geometry in `Reset` or from the stream in `Deserialize`;
            /// only the value 1 selects a factory.
            /// </summary>
            private int sectionType;
            private ReinfAreaFactory factory;

            /// <summary>
            /// `Clear` runs before `owner` is set; this works because it only creates an empty
            /// list.
            /// </summary>
            public ExtraSpanData(BeamDesignData data)
            {
                Clear();
                owner = data;
            }

            public int AreaCount()
            {
                return ReinfAreas.Count;
            }

            public void Clear()
            {
                Setup(0);
            }

            /// <summary>
            /// The count is not used; the list always starts empty.
            /// </summary>
            public void Setup(int count)
            {
                ReinfAreas = new List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea>();
            }

            /// <summary>
            /// For any section type other than 1, the factory keeps whatever value it had before.
            /// </summary>
            private void CreateFactory()
            {
                if (sectionType == 1)
                {
                    factory = new BeamAreaFactory();
                }
            }

            public void Reset()
            {
                sectionType = (int)owner.SpanGeometry.Section;
                CreateFactory();
            }

            /// <summary>
            /// Writes the section type, then the area count, then each area, which is the order
            /// `Deserialize` reads them back.
            /// </summary>
            public void Serialize(BinaryWriter writer)
            {
                writer.Write(sectionType);
                writer.Write(AreaCount());

                for (int i = 0; i < AreaCount(); i++)
                {
                    ReinfAreas[i].Save(ref writer);
                }
            }

            /// <summary>
            /// The factory is rebuilt from the stored section type before any area is created, and
            /// the list is emptied so that loading replaces the areas rather than appending to
            /// them.
            /// </summary>
            public void Deserialize(BinaryReader reader)
            {
                sectionType = reader.ReadInt32();
                CreateFactory();
                Clear();
                int count = reader.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    ReinfAreas.Add(factory.CreateArea());
                    // Each area loads itself with the file's version, so the area format can
                    // differ between versions.
                    ReinfAreas[i].Load(ref reader, FileVersion);
                }
            }

            public static bool operator ==(ExtraSpanData a, ExtraSpanData b)
            {
                // Areas are compared in list order, by position and by the top and bottom
                // reinforcement; areas not yet calculated (NaN) match each other.
                if ((object)a != null && (object)b != null)
                {
                    if (a.ReinfAreas.Count != b.ReinfAreas.Count) return false;

                    for (int i = 0; i < a.ReinfAreas.Count; i++)
                    {
                        REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam A = a.ReinfAreas[i] as REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam;
                        REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam B = b.ReinfAreas[i] as REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam;
                        if (A == null || B == null) return false;
                        if (!A.Position.Equals(B.Position) || !A.ReinfAlongTop.Equals(B.ReinfAlongTop) || !A.ReinfAlongBottom.Equals(B.ReinfAlongBottom)) return false;
                    }
                }

                // If one is null, but not both, return false.
                if (((object)a != null) && ((object)b == null))
                {
                    return false;
                }

                if (((object)b != null) && ((object)a == null))
                {
                    return false;
                }

                // Reached also when both are non-null and every area matched, or when both are
                // null.
                return true;

            }

            /// <summary>
            /// Defined as the negation of `==`, so nulls and area lists are handled the same way.
            /// </summary>
            public static bool operator !=(ExtraSpanData a, ExtraSpanData b)
            {
                if (a == b)
                    return false;

                return true;
            }

            /// <summary>
            /// Returns the first stored area the factory calls equal to `ai` (for beam areas,
            /// position within 1e-5), or null when none is equal.
            /// </summary>
            public REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea FindMatch(REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea ai)
            {
                REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea ai_result = null;
                foreach (var item in ReinfAreas)
                {
                    if (factory.AreEqual(item, ai))
                    {
                        ai_result = item;
                        break;
                    }
                }
                return ai_result;
            }

            /// <summary>
            /// Replaces all areas with `count` new ones at the midpoints of equal slices of
            /// `definedRebarHeight`. With a count of 3 and a height of 0.2, the positions are 0.1,
            /// 0.3 and 0.5.
            /// </summary>
            public void Generate(int count, double definedRebarHeight)
            {
                Clear();
                for (int i = 0; i < count; i++)
                {
                    // Areas are made with `CreateArea(x)`, so their top and bottom values start as
                    // NaN.
                    ReinfAreas.Add(factory.CreateArea((i * definedRebarHeight) + (0.5 * definedRebarHeight)));
                }
            }

            /// <summary>
            /// Makes beam areas and compares them by position only, ignoring their reinforcement
            /// values.
            /// </summary>
            public class BeamAreaFactory : ReinfAreaFactory
            {
                public override REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea CreateArea()
                {
                    return new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam();
                }

                public override REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea CreateArea(double x)
                {
                    return new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam(x, double.NaN, double.NaN);
                }

                /// <summary>
                /// Any argument that is not a beam area makes the result false.
                /// </summary>
                public override bool AreEqual(REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea a, REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea b)
                {
                    bool result = false;
                    REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam A = a as REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam;
                    REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam B = b as REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam;
                    if (A != null && B != null)
                    {
                        if (Math.Abs(A.Position - B.Position) < 1E-05) result = true;
                    }
                    return result;
                }
            }

            /// <summary>
            /// Lets `ExtraSpanData` create and compare areas without knowing their concrete type.
            /// </summary>
            public abstract class ReinfAreaFactory
            {
                public abstract REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea CreateArea();

                public abstract REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea CreateArea(double x);

                public abstract bool AreEqual(REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea a, REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea b);

            }
        }

        public partial class SectionData : IBeamModel
        {
            private const double DimensionTolerance = 1e-05;
            public int Position;
            public int BottomBarCount;
            public int StirrupCount;
            public int LayerIndex;
            public int Kind;
            public int Level;
            public string Name;
            public string Material;
            public string TopBarSize;
            public string BottomBarSize;
            public string BottomMaterial;
            public string Label;
            public BarItem BottomBarItem;
            public BarItem TopBarItem;
            public HookItem StirrupSection;
            public HookItem TopSection;

            public MaterialItem BottomBarInfo;
            public MaterialItem TopBarInfo;
            public int Count;
            public int Order;
            public int Index;
            public double TopStartOffset;
            public double Depth;
            public bool HasStirrups;
            public double BottomStartOffset;
            public double BottomEndOffset;
            public double SpacingOffset;
            private BeamDesignData beamData;

            /// <summary>
            /// `Setup` gives every field its default, and the references are resolved later by
            /// `Reset` or `CopyFields`.
            /// </summary>
            public SectionData(BeamDesignData data)
            {
                Setup(1);
                beamData = data;
            }

            /// <summary>
            /// Copies by value: the new object is given defaults, then every stored field is copied
            /// and the references are looked up again by `CopyFields`.
            /// </summary>
            public SectionData(SectionData source)
            {
                Setup(source.SpanCount());
                beamData = source.beamData;
                source.CopyTo(this);
            }

            public void CopyTo(SectionData other)
            {
                CopyFields(other, other.SpanCount());
            }

            /// <summary>
            /// Copies the names and indices, re-resolves the bar and hook objects from them on the
            /// target, and then copies the lengths. The second argument is not read.
            /// </summary>
            public void CopyFields(SectionData other, int a)
            {
                other.Position = Position;
                other.BottomBarCount = BottomBarCount;
                other.StirrupCount = StirrupCount;
                other.LayerIndex = LayerIndex;
                other.Kind = Kind;
                other.Level = Level;
                other.Name = Name;
                other.Material = Material;
                other.TopBarSize = TopBarSize;
                other.BottomBarSize = BottomBarSize;
                other.BottomMaterial = BottomMaterial;
                other.Label = Label;

                // The references are looked up in the target's database rather than copied, and
                // the lookup can rewrite the size, index and material fields that were just
                // copied.
                other.UpdateReferences(0);

                other.Count = Count;
                other.Order = Order;
                other.Index = Index;
                other.TopStartOffset = TopStartOffset;
                other.Depth = Depth;

                other.HasStirrups = HasStirrups;
                other.BottomStartOffset = BottomStartOffset;
                other.BottomEndOffset = BottomEndOffset;
                other.SpacingOffset = SpacingOffset;
            }

            /// <summary>
            /// The count is not read. The lengths start at -1, and the bottom offsets at -1 and
            /// `SpacingOffset` at 0.
            /// </summary>
            public void Setup(int count)
            {
                Position = 0;
                BottomBarCount = 0;
                StirrupCount = 0;
                LayerIndex = 0;
                Kind = 0;
                Level = 0;
                Name = "";
                Material = "";
                TopBarSize = "";
                BottomBarSize = "";
                BottomMaterial = "";
                Label = "";
                BottomBarItem = null;
                TopBarItem = null;
                StirrupSection = null;
                TopSection = null;
                BottomBarInfo = null;
                TopBarInfo = null;
                Count = 0;
                Order = 0;
                Index = 0;
                TopStartOffset = -1;
                Depth = -1;
                HasStirrups = false;
                BottomStartOffset = -1;
                BottomEndOffset = -1;
                SpacingOffset = 0;
            }

            /// <summary>
            /// Always runs `Reset`. For interface types 3 and 4, it also looks the bars up again
            /// for `normName`.
            /// </summary>
            public void UpdateUnits(Autodesk.REX.Common.REXInterfaceType interfaceType, Autodesk.REX.Common.REXUnitsSystemType unitsSystem, string normName)
            {
                Reset();
                if (interfaceType == (Autodesk.REX.Common.REXInterfaceType)3 || interfaceType == (Autodesk.REX.Common.REXInterfaceType)4)
                {
                    // The default leg height is taken before the bars change, so an exact equality
                    // below picks out legs that still hold that default. Legs the user set to
                    // another length are kept.
                    double legH = LegHeight();
                    beamData.FindLayerForBar(ref TopBarItem, Material, ref TopBarInfo, TopBarSize, normName);
                    beamData.FindLayerForBar(ref BottomBarItem, BottomMaterial, ref BottomBarInfo, BottomBarSize, normName);
                    // end legs that Reset gave their default length are sized again with the bars chosen here
                    if (TopStartOffset == legH)
                        TopStartOffset = LegHeight();
                    if (Depth == legH)
                        Depth = LegHeight();
                }
            }

            /// <summary>
            /// Brings the fields into their valid ranges, re-resolves the references and resets any
            /// out-of-range length to its default.
            /// </summary>
            public void Reset()
            {
                // A span count outside 1..`GeomNumberSpan` falls back to 1.
                if (Count < 1 || Count > beamData.SpanGeometry.GeomNumberSpan)
                {
                    Count = 1;
                }

                // `Index` and `Order` are raised to 2 when they are below `LegCount()`.
                if (Index < LegCount())
                {
                    Index = 2;
                }

                if (Order < LegCount())
                {
                    Order = 2;
                }

                // The bar and hook references are re-resolved against the database before the
                // end legs, whose default length takes the bars' diameters.
                UpdateReferences(beamData.SpanGeometry.GeomNumberSpan);

                // Computed after `UpdateReferences`, because it reads the diameters of the newly
                // resolved bars.
                double legH = LegHeight();
                // Each end leg outside its allowed range takes the default leg height. The top leg
                // is checked against `MinimumClearance`..`TopMaxOffset`, and `Depth` against
                // `ExtraClearance`..`BottomMaxOffset`.
                if (TopStartOffset < MinimumClearance() || TopStartOffset > TopMaxOffset())
                {
                    TopStartOffset = legH;
                }

                if (Depth < ExtraClearance() || Depth > BottomMaxOffset())
                {
                    Depth = legH;
                }

                // The bottom offsets are reset to 0, not to the leg height, when they fall outside
                // their bounds.
                if (BottomStartOffset < MinimumClearance() || BottomStartOffset > ClearWebDepth())
                {
                    BottomStartOffset = 0;
                }

                if (BottomEndOffset < ExtraClearance() || BottomEndOffset > NetWebDepth())
                {
                    BottomEndOffset = 0;
                }

                // `SpacingOffset` only has an upper cap of `MinSpanLength()`; values below it are
                // kept.
                double maxPileNotComp = MinSpanLength();
                if (SpacingOffset > maxPileNotComp)
                {
                    SpacingOffset = maxPileNotComp;
                }
            }

            /// <summary>
            /// The default length of the end legs: from the bottom bars' axis up to the top bars'
            /// axis, the height inside the cover (on both faces) less the stirrups on both faces and
            /// half of each bar.
            /// </summary>
            private double LegHeight()
            {
                // Example: a beam height of 0.5 with a `MiddleSpacing` of 0.03 gives 0.44;
                // stirrups of 0.01 and bars of 0.016 and 0.02 then give 0.44 − 0.02 − 0.018 =
                // 0.402.
                double maxH = Math.Max(0, beamData.SpanGeometry.GeomHBeam - beamData.Concrete.MiddleSpacing * 2);
                // Both bar items must already be resolved; the result is clamped at 0 for shallow
                // beams.
                return Math.Max(0, maxH - 2 * beamData.Concrete.SpanBarSet.GetDiameter() - (TopBarItem.GetDiameter() + BottomBarItem.GetDiameter()) / 2);
            }

            /// <summary>
            /// Looks up the top and bottom bars by material and index, then their layer info, then
            /// the two hooks by name and index. The parameter is not read.
            /// </summary>
            private void UpdateReferences(int a)
            {
                TopBarItem = beamData.GetSectionByName(Material, BottomBarCount);
                BottomBarItem = beamData.GetSectionByName(BottomMaterial, Kind);

                // `ResolveLayer` receives the size, index and material by reference and may change
                // them to agree with the bar it found.
                TopBarInfo = beamData.ResolveLayer(TopBarItem, ref TopBarSize, ref StirrupCount, ref Material);
                BottomBarInfo = beamData.ResolveLayer(BottomBarItem, ref BottomBarSize, ref LayerIndex, ref BottomMaterial);

                TopSection = beamData.FindRebarDiameter(Name, Position);
                StirrupSection = beamData.FindRebarDiameter(Label, Level);
            }

            /// <summary>
            /// Writes only names, indices and lengths, not the object references; the field order
            /// must match `Deserialize`.
            /// </summary>
            public void Serialize(BinaryWriter writer)
            {
                writer.Write(Position);
                writer.Write(BottomBarCount);
                writer.Write(StirrupCount);
                writer.Write(LayerIndex);
                writer.Write(Kind);
                writer.Write(Level);
                writer.Write(Name);
                writer.Write(Material);
                writer.Write(TopBarSize);
                writer.Write(BottomBarSize);
                writer.Write(BottomMaterial);
                writer.Write(Label);
                writer.Write(Count);
                writer.Write(Order);
                writer.Write(Index);
                writer.Write(TopStartOffset);
                writer.Write(Depth);

                writer.Write(HasStirrups);
                writer.Write(BottomStartOffset);
                writer.Write(BottomEndOffset);
                writer.Write(SpacingOffset);
            }

            /// <summary>
            /// Reads in the same order as `Serialize`. Bar and hook references are not rebuilt here
            /// but are left for `Reset` to resolve.
            /// </summary>
            public void Deserialize(BinaryReader reader)
            {
                Position = reader.ReadInt32();
                BottomBarCount = reader.ReadInt32();
                StirrupCount = reader.ReadInt32();
                LayerIndex = reader.ReadInt32();
                Kind = reader.ReadInt32();
                Level = reader.ReadInt32();
                Name = reader.ReadString();
                Material = reader.ReadString();
                TopBarSize = reader.ReadString();
                BottomBarSize = reader.ReadString();
                BottomMaterial = reader.ReadString();
                Label = reader.ReadString();
                Count = reader.ReadInt32();
                Order = reader.ReadInt32();
                Index = reader.ReadInt32();
                // Only these two lengths are multiplied by `LegacyLengthScale` as they are read.
                TopStartOffset = reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
                Depth = reader.ReadDouble() * BeamDesignData.LegacyLengthScale;

                // Files with a version of 8 or less lack these four fields, so they keep their
                // current values.
                if (beamData.VersionLoaded > 8)
                {
                    HasStirrups = reader.ReadBoolean();
                    BottomStartOffset = reader.ReadDouble();
                    BottomEndOffset = reader.ReadDouble();
                    SpacingOffset = reader.ReadDouble();
                }
            }

            /// <summary>
            /// Taken directly from the concrete settings' `GetMaxMiddleSpacing()`.
            /// </summary>
            public double BarLength()
            {
                return beamData.Concrete.GetMaxMiddleSpacing();
            }

            /// <summary>
            /// Upper bound for `TopStartOffset`: the height inside the cover on both faces, clamped
            /// at 0, when the first support is separated, and the fixed 100 otherwise.
            /// </summary>
            public double TopMaxOffset()
            {
                double maxH = beamData.SpanGeometry.GeomHBeam - beamData.Concrete.MiddleSpacing * 2;
                if (maxH < 0)
                    maxH = 0;
                if (beamData.IsSupportSeparated(0))
                    return maxH;
                else
                    return 100;
            }

            public double BottomMaxOffset()
            {
                double maxH = beamData.SpanGeometry.GeomHBeam - beamData.Concrete.MiddleSpacing * 2;
                if (maxH < 0)
                    maxH = 0;
                // Same bound as `TopMaxOffset`, but it tests the last support, at index
                // `GeomNumberSupp` − 1.
                if (beamData.IsSupportSeparated(beamData.SpanGeometry.GeomNumberSupp - 1))
                    return maxH;
                else
                    return 100;
            }
        }

        /// <summary>
        /// Holds the mounting parts placed on the beam, with a list-based save, load and
        /// comparison.
        /// </summary>
        public class MountingPartsData : IBeamModel
        {
            private const double tolerance = 1e-05;

            public List<REX.Common.Revit.Concrete.MountingPart> MountingParts;
            private BeamDesignData owner;

            public MountingPartsData(BeamDesignData data)
            {
                Setup(1);
                owner = data;
            }

            public void Setup(int count)
            {
                MountingParts = new List<REX.Common.Revit.Concrete.MountingPart>();
            }

            /// <summary>
            /// Nothing needs to be brought into range, so `Reset` does nothing.
            /// </summary>
            public void Reset()
            {

            }

            /// <summary>
            /// Writes the count, then each part in order; `Deserialize` relies on that count.
            /// </summary>
            public void Serialize(BinaryWriter writer)
            {
                writer.Write(MountingParts.Count);
                foreach (var mountingPart in MountingParts)
                {
                    mountingPart.Save(ref writer);
                }
            }

            public void Deserialize(BinaryReader reader)
            {
                int count = reader.ReadInt32();
                // Loading replaces the list instead of appending to it.
                MountingParts = new List<REX.Common.Revit.Concrete.MountingPart>();
                for (int i = 0; i < count; i++)
                {
                    REX.Common.Revit.Concrete.MountingPart mP = new REX.Common.Revit.Concrete.MountingPart();
                    mP.Load(ref reader);
                    MountingParts.Add(mP);
                }
            }

            /// <summary>
            /// Two lists are equal when they have the same length and parts match position by
            /// position. Names and face type must be equal; X, Y and angle may differ by up to
            /// 1e-5. Two nulls are equal.
            /// </summary>
            public static bool operator ==(MountingPartsData a, MountingPartsData b)
            {
                if ((object)a != null && (object)b != null)
                {
                    if (a.MountingParts.Count != b.MountingParts.Count) return false;

                    for (int i = 0; i < a.MountingParts.Count; i++)
                    {
                        if (a.MountingParts[i].FamilyName != b.MountingParts[i].FamilyName) return false;
                        if (a.MountingParts[i].TypeName != b.MountingParts[i].TypeName) return false;
                        if (a.MountingParts[i].FaceType != b.MountingParts[i].FaceType) return false;
                        if (Math.Abs(a.MountingParts[i].X - b.MountingParts[i].X) > tolerance) return false;
                        if (Math.Abs(a.MountingParts[i].Y - b.MountingParts[i].Y) > tolerance) return false;
                        if (Math.Abs(a.MountingParts[i].Angle - b.MountingParts[i].Angle) > tolerance) return false;
                    }
                }

                // Reached when both are null or every part matched, except when exactly one side
                // is null.
                if ((object)a != null && (object)b == null)
                {
                    return false;
                }

                if ((object)b != null && (object)a == null)
                {
                    return false;
                }

                return true;
            }

            /// <summary>
            /// Negation of `==`, with the same null rules.
            /// </summary>
            public static bool operator !=(MountingPartsData a, MountingPartsData b)
            {
                if (a == b)
                    return false;

                return true;
            }
        }

        /// <summary>
        /// A copy of the database results together with one set of display and placement values.
        /// </summary>
        public class SectionSnapshot : DesignResults
        {
            public int Number;
            public string Material;
            public string Quantity;
            public string Grade;
            public double Length;
            public double Width;
            public double Depth;
            public double Spacing;
            public double Elevation;
            public bool IsSelected;
            public bool IsEnabled;
            public double Offset;
            public string Arrangement;
            public double Angle;
            public double EndSpacing;
            public bool SpacingEnabled;
            public FamilyCache.FamilySymbolCache Settings;

            public SectionSnapshot()
            {
                InitializeCollections();
            }

            /// <summary>
            /// Clears the base collections and sets every field listed below to empty, zero or
            /// false, except `SpacingEnabled`, which starts true. `Settings` is not touched.
            /// </summary>
            public override void InitializeCollections()
            {
                base.InitializeCollections();
                Number = 0;
                Material = "";
                Quantity = "";
                Grade = "";
                Length = 0;
                Width = 0;
                Offset = 0;
                Depth = 0;
                Spacing = 0;
                Elevation = 0;
                IsSelected = false;
                IsEnabled = false;
                Arrangement = "";
                Angle = 0;
                EndSpacing = 0;
                SpacingEnabled = true;
            }

            /// <summary>
            /// Reinitializes this object, then adds the source's span ids, support ids, sections,
            /// connections and joints in order and copies its flag. The fields this class declares
            /// are left at their defaults.
            /// </summary>
            public void CopyFrom(DesignResults source)
            {
                // Without this step, the items would be added after the items already held.
                InitializeCollections();
                for (int i = 0; i < source.SpanIdCount(); i++)
                {
                    AddSpanId(source.GetSpanId(i));
                }

                for (int i = 0; i < source.SupportIdCount(); i++)
                {
                    AddSupportId(source.GetSupportId(i));
                }

                for (int i = 0; i < source.SectionCount(); i++)
                {
                    AddSection(source.GetSection(i));
                }

                for (int i = 0; i < source.ConnectionCount(); i++)
                {
                    AddConnection(source.GetConnection(i));
                }

                for (int i = 0; i < source.JointCount(); i++)
                {
                    AddJoint(source.GetJoint(i));
                }

                IsFlagged = source.IsFlagged;
            }

            /// <summary>
            /// `Settings` ends up holding the object that was passed in.
            /// </summary>
            public void SetSettings(FamilyCache.FamilySymbolCache a)
            {
                Settings = new FamilyCache.FamilySymbolCache();
                Settings = a;
            }
        }
    }
}

/*
 * Reads steel section dimensions and lists materials from an open Robot model through the RobotOM
 * label server. The public ReadSectionData overloads fill a SectionParams with a name and material
 * and hand it to one shared core. The core finds the section label in the structure or loads it
 * from the section database, then converts its dimensions into base length units. It takes a
 * non-standard geometry entry for the given node when a node and bar number are given. The
 * material loaders share one filter by material kind, and each reader sets Interactive to 0 while
 * it works and back to 1 before returning.
 */
using RobotOM;
using static REX.Common.REXUnits;
using Autodesk.REX.Common;
using REX.Common.Robot.Tools;
using REX.Common.Geometry;

namespace REX.Common.Robot.Tools
{
    public class RobotDataManagers
    {

        #region Section operations

        // Read section geometry data
	
        public static bool ReadSectionData(string sectionName, string material, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            // Node and bar number are passed as 0, so the core reads standard geometry unless
            // defType is a cantilever column and the section has more than one non-standard entry.
            section.name = sectionName;
            section.materialName = material;

            return ReadSectionDataCore(ref section, 0, 0, robotApp, units, defType);
        }
	
        public static bool ReadSectionData(RJointProfile profile, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            // A null profile returns false without touching section or the application.
            if (profile == null)
                return false;

            section.name = profile.Section;
            section.materialName = profile.Material;

            return ReadSectionDataCore(ref section, 0, 0, robotApp, units, defType);
        }
	
        public static bool ReadSectionData(int node, RJointProfile profile, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            if (profile == null)
                return false;

            section.name = profile.Section;
            section.materialName = profile.Material;

            // Passing the node and the profile's bar number lets the core pick the non-standard
            // geometry entry at that end of the bar.
            return ReadSectionDataCore(ref section, node, profile.BarNumber, robotApp, units, defType);
        }

        #endregion Section operations
        
        #region Auxiliary methods - common for above functions

        // Read section geometry data core

        private static bool ReadSectionDataCore(ref SectionParams section, int node, int barNumber, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            IRobotLabel label;
            IRobotBarSectionData sectionData = null;
            // Starts true and is cleared only when the structure already has a label under the
            // section name and creating it returns a label; otherwise the database load below
            // runs.
            bool loadFromDatabase = true;

            // before doing anything you have to turn off the interactive mode

            robotApp.Interactive = 0;

            // firstly, you have to check whether a bar section exists in the structure
            
            if (robotApp.Project.Structure.Labels.IsAvailable(IRobotLabelType.I_LT_BAR_SECTION, section.name))
            {
                label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, section.name);
                if (label != null) 
                { 
                    sectionData = label.Data as IRobotBarSectionData;
                    loadFromDatabase = false;
                }
            }
            
            if (loadFromDatabase)
            {
                // if it's not available, you have to create a label and load  the data from database

                label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, "");

                // The interactive flag is restored on this early return, as on the normal exit,
                // because it was set to 0 above.
                if (label == null) //can't read section
                {
                    robotApp.Interactive = 1;
                    return false;
                }

                sectionData = label.Data as IRobotBarSectionData;
                // The label created with an empty name is filled from the section database by the
                // requested section name.
                sectionData.LoadFromDBase(section.name);
            }
            
            // If neither path produced section data, section keeps its earlier dimensions and the
            // method still returns true; false comes only from a failed label creation.
            if (sectionData != null) //got name correctly
            {
                bool useStandardGeometry = true;

                // Non-standard geometry is used only when the section has more than one
                // non-standard entry and either the joint is a cantilever column or both node and
                // bar number are positive.
                if (sectionData.NonstdCount > 1) 
                {
                    if (defType == IRJointConnectionDefType.I_JCDT_CANT_COLUMN || (node > 0 && barNumber > 0)) 
                    {
                        useStandardGeometry = false;

                        RobotBar Bar = null;

                        // A cantilever column never looks up a bar, and every test below checks
                        // the cantilever case first, so Bar is used only for other joint types.
                        if (defType != IRJointConnectionDefType.I_JCDT_CANT_COLUMN) 
                        {
                            RobotStructure Str = robotApp.Project.Structure;
                            Bar = Str.Bars.Get(barNumber) as RobotBar;
                        }
                        
                        IRobotBarSectionNonstdData NonstdData = null;
                        
                        // Scans entries from 1 and stops at the first whose Position matches the
                        // bar end the joint sits on: 0.0 for the start, 1.0 for the end, swapped
                        // when the bar's section is reversed. For a cantilever column the first
                        // entry at 0.0 is taken. If no entry matches, NonstdData holds the last
                        // entry read.
                        for (int i = 1; i <= sectionData.NonstdCount; i++) 
                        {
                            NonstdData = sectionData.GetNonstd(i);
                            if (NonstdData != null)
                            {
                                // Example: node 12 equal to Bar.StartNode on a non-reversed bar
                                // picks the entry at position 0.0; on a reversed bar it picks the
                                // one at 1.0.
                                if (defType == IRJointConnectionDefType.I_JCDT_CANT_COLUMN || Bar.StartNode == node) 
                                {
                                    if (defType == IRJointConnectionDefType.I_JCDT_CANT_COLUMN || !Bar.ReversedSection) 
                                    {
                                        if (NonstdData.Position == 0.0) break;
                                        // geometry at start node
                                    } 
                                    else 
                                    {
                                        if (NonstdData.Position == 1.0) break; 
                                        // geomery at end node
                                    }
                                } 
                                else
                                {
                                    if (!Bar.ReversedSection) 
                                    {
                                        if (NonstdData.Position == 1.0) break;
                                        // geometry at end node
                                    }
                                    else 
                                    {
                                        if (NonstdData.Position == 0.0) break;
                                        // geometry at start node
                                    }
                                }
                            }
                        }
                        
                        // The four width fields all come from the same non-standard value, and the
                        // two thicknesses from two others.
                        if (NonstdData != null) 
                        {
                            section.Dimens.h = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)0), EnumUnits.UNIT_LENGTH);  
                            section.Dimens.b = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)1), EnumUnits.UNIT_LENGTH);
                            section.Dimens.bf = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)1), EnumUnits.UNIT_LENGTH);
                            section.Dimens.b2 = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)1), EnumUnits.UNIT_LENGTH);
                            section.Dimens.bf2 = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)1), EnumUnits.UNIT_LENGTH);
                            section.Dimens.tw = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)3), EnumUnits.UNIT_LENGTH);
                            section.Dimens.tf = units.BaseFromInterface(NonstdData.GetValue((IRobotBarSectionNonstdDataValue)2), EnumUnits.UNIT_LENGTH);
                            // The height read above is increased by both flange thicknesses: a
                            // stored 300 with tf 10 gives h = 300 + 2 × 10 = 320, in base units.
                            section.Dimens.h =  section.Dimens.h + 2 * section.Dimens.tf;
                        }
                    }
                }

                // Used when the section has too few non-standard entries or the joint type, node
                // and bar do not call for them; b and bf share one value, and b2 and bf2 share
                // another.
                if (useStandardGeometry)
                {
                    section.Dimens.h = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)12), EnumUnits.UNIT_LENGTH);
                    section.Dimens.b = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)13), EnumUnits.UNIT_LENGTH);
                    section.Dimens.bf = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)13), EnumUnits.UNIT_LENGTH);
                    section.Dimens.b2 = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)34), EnumUnits.UNIT_LENGTH);  
                    section.Dimens.bf2 = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)34), EnumUnits.UNIT_LENGTH);
                    section.Dimens.tw = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)14), EnumUnits.UNIT_LENGTH);
                    section.Dimens.tf = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)15), EnumUnits.UNIT_LENGTH);
                }

                // Radii and shape type come from the standard data in both branches, so they are
                // set even when the widths came from a non-standard entry.
                section.Dimens.r = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)16), EnumUnits.UNIT_LENGTH);
                section.Dimens.r2 = units.BaseFromInterface(sectionData.GetValue((IRobotBarSectionDataValue)17), EnumUnits.UNIT_LENGTH);
                // shapeType holds the integer form of the RobotOM shape enum, which
                // IsChannelProfile tests against its code list.
                section.shapeType = (int)sectionData.ShapeType;
            }

            // turn on the interactive
            robotApp.Interactive = 1;

            return true;
        }
        
        /// <summary>
        /// Reads the same standard dimensions as the core above for a separately named section,
        /// converted with units.Base and the RobotOM interface type. For a cantilever column it
        /// skips the structure lookup and always loads from the database, through a label created
        /// under the structure's default bar section name. Interactive mode is restored before the
        /// values are read. It returns false only when label creation fails, and it fills the
        /// caller's section object in place.
        /// </summary>
        private static bool ReadConcreteSectionDataCore(SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType, string sectionName)
        {
            IRobotLabel label;
            IRobotBarSectionData sectionData = null;
            bool loadFromDatabase = true;

            // before doing anything you have to turn off the interactive mode

            robotApp.Interactive = 0;

            if (defType != IRJointConnectionDefType.I_JCDT_CANT_COLUMN)
            {
                // firstly, you have to check whether a bar section exists in the structure

                if (robotApp.Project.Structure.Labels.IsAvailable(IRobotLabelType.I_LT_BAR_SECTION, sectionName))
                {
                    label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, sectionName);
                    if (label != null) 
                    {
                        sectionData = label.Data as IRobotBarSectionData;
                        loadFromDatabase = false;
                    }
                }
            }

            if (loadFromDatabase)
            {
                // if it's not available, you have to create a label and load  the data from database

                string sect_default = robotApp.Project.Structure.Labels.GetDefault(IRobotLabelType.I_LT_BAR_SECTION);
                label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, sect_default);

                if (label == null) //can't read section
                {
                    robotApp.Interactive = 1;
                    return false;
                }

                sectionData = label.Data as IRobotBarSectionData;
                sectionData.LoadFromDBase(sectionName);
            }

            // turn on the interactive
            robotApp.Interactive = 1;

            if (sectionData != null) //got name correctly
            {
                section.Dimens.h = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)12), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.b = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)13), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.bf = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)13), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.b2 = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)34), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.bf2 = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)34), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.tw = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)14), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.tf = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)15), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.r = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)16), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.Dimens.r2 = units.Base(sectionData.GetValue((IRobotBarSectionDataValue)17), EnumUnits.UNIT_LENGTH, REXInterfaceType.RobotOM);
                section.shapeType = (int)sectionData.ShapeType;
            }

            return true;
        }

        #endregion Auxiliary methods - common for above functions

        /// <summary>
        /// Returns true for six fixed shapeType codes and false for all others, including the 0 of
        /// a SectionParams that was never read.
        /// </summary>
        public static bool IsChannelProfile(SectionParams m_Section)
        {
            switch (m_Section.shapeType)
            {
                case 37:
                    return true;
                case 38:
                    return true;
                case 39:
                    return true;
                case 40:
                    return true;
                case 1102:
                    return true;
                case 1202:
                    return true;
                default:
                    return false;
            }
        }

        public static bool IsIsoscelesProfile(SectionParams m_Section)
        {
            // Compares height with width within an absolute tolerance of 1e-12, in whatever units
            // Dimens holds; any larger difference counts as not isosceles.
            return (System.Math.Abs(m_Section.Dimens.h - m_Section.Dimens.b) < 0.000000000001);
        }

        #region Materials operations

        // Load available steel materials from Robot database

        public static bool LoadSteelMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp)
        {
            return LoadMaterials(ref AvailableMaterials, RobotApp, MaterialKind.Steel);
        }

        // Load available concrete materials from Robot database

        public static bool LoadConcreteMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp)
        {
            return LoadMaterials(ref AvailableMaterials, RobotApp, MaterialKind.Concrete);
        }
        #endregion Materials operations

        /// <summary>
        /// Chooses which RobotOM material type LoadMaterials accepts alongside generic materials.
        /// </summary>
        private enum MaterialKind
        {
            Steel = 0,
            Concrete = 1
        };

        private static bool LoadMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp, MaterialKind materialType)
        {
            // Preset so the caller still gets the single entry "default" when the method returns
            // false because nothing matched.
            AvailableMaterials = new string[] { "default" };

            IRobotLabel Label;
            int Count;
            string[] AvailableMaterial;
            int Index;
            int n;
            string temp;

            //Robot interactive mode is turned off while labels are read
            RobotApp.Interactive = 0;

            RobotLabelServer RobotLabelServer = RobotApp.Project.Structure.Labels;
            // Reads all material label names in the model; the scratch array is sized to that
            // total so every name could be kept.
            RobotNamesArray RobotNamesArray = RobotLabelServer.GetAvailableNames(IRobotLabelType.I_LT_MATERIAL) as RobotNamesArray;

            Count = RobotNamesArray.Count;
            AvailableMaterial = new string[Count];
            Index = 0;

            //Filtering materials by their type
            for (n = 1; n <= Count; n++)
            {
                
                temp = RobotNamesArray.Get(n);
                // Names whose label or material data cannot be obtained are skipped rather than
                // failing the whole load.
                Label = RobotLabelServer.Create(IRobotLabelType.I_LT_MATERIAL, temp);
                if (Label == null)
                    continue;

                IRobotMaterialData MaterialData = Label.Data as IRobotMaterialData;
                if (MaterialData == null)
                    continue;
                IRobotMaterialType RequiredType = (materialType == MaterialKind.Concrete) ? IRobotMaterialType.I_MT_CONCRETE : IRobotMaterialType.I_MT_STEEL;
                // Generic materials pass for either kind, so the same generic material appears in
                // both the steel and the concrete list.
                if (MaterialData.Type == RequiredType || MaterialData.Type == IRobotMaterialType.I_MT_GENERIC)
                    AvailableMaterial[Index++] = temp;
                                        
            }

            //Robot can now go back to its normal interactive state
            RobotApp.Interactive = 1;

            //Placing materials in the output array
            if (Index > 0)
            {
                // Matches are copied into an array sized to the match count. The loop runs from
                // the last index down, so with 3 matches it fills slots 2, 1 and 0, keeping the
                // model's name order.
                AvailableMaterials = new string[Index];
                for (; Index > 0; Index--)
                    AvailableMaterials[Index - 1] = AvailableMaterial[Index - 1];
            }
            else
                return false;

            return true;
        }

    } //class
} //namespace

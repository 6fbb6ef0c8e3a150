/*
 * Reads material names and bar section data from a Robot model through the RobotOM API and turns
 * them into SectionParams values in base units. Each public ReadSectionData overload sets the
 * section and material names, then hands off to a private loader. The loader uses the model's
 * section label if one exists, otherwise it loads the section from the database. For sections with
 * more than one nonstandard entry, it reads the dimensions at the joint's end of the bar. The
 * material loaders filter the model's material labels by type. Robot's Interactive flag is set to
 * 0 while the model is queried and back to 1 afterwards.
 */
namespace REX.Common.Robot.Tools
{
    using Autodesk.REX.Common;
    using Autodesk.REX.Controls;
    using REX.Common.Geometry;
    using RobotOM;
    using System;
    using System.Windows.Forms;

    public class RobotDataManagers
    {
        /// <summary>
        /// True when the section's shape code is one of a fixed set of six codes; any other code
        /// gives false.
        /// </summary>
        public static bool IsChannelProfile(SectionParams m_Section)
        {
            switch (m_Section.shapeType)
            {
                case 0x25:
                case 0x26:
                case 0x27:
                case 40:
                case 0x44e:
                case 0x4b2:
                    return true;
            }
            return false;
        }

        public static bool IsIsoscelesProfile(SectionParams m_Section)
        {
            // Compares height and width with a tolerance of 1e-12 instead of exact equality, so h
            // = b = 0.1 gives true, while h = 0.1, b = 0.12 gives false.
            return (System.Math.Abs((double) (m_Section.Dimens.h - m_Section.Dimens.b)) < 1E-12);
        }

        public static bool LoadConcreteMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp)
        {
            return LoadMaterials(ref AvailableMaterials, RobotApp, MaterialFamily.Concrete);
        }

        public static bool LoadSteelMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp)
        {
            return LoadMaterials(ref AvailableMaterials, RobotApp, MaterialFamily.Steel);
        }

        /// <summary>
        /// Fills availableMaterials with the names of the model's material labels whose type
        /// matches the family. Returns false when none match, and the array is then left as the
        /// single-entry placeholder set first.
        /// </summary>
        private static bool LoadMaterials(ref string[] availableMaterials, RobotApplication robotApp, MaterialFamily family)
        {
            // The placeholder is assigned before any Robot call, so callers always get a non-null
            // array, even when nothing matches.
            string[] strArray = new string[] { "default" };
            availableMaterials = strArray;
            robotApp.Interactive = 0;
            RobotLabelServer labels = robotApp.Project.Structure.Labels;
            RobotNamesArray availableNames = labels.GetAvailableNames(IRobotLabelType.I_LT_MATERIAL);
            int count = availableNames.Count;
            // Sized for every label, because the number of matches is only known after the loop;
            // it is trimmed further down.
            string[] strArray2 = new string[count];
            int index = 0;
            int num3 = count;
            // RobotNamesArray is indexed from 1 to Count, not from 0.
            for (int i = 1; i <= num3; i++)
            {
                string str2 = availableNames.Get(i);
                IRobotLabel label2 = labels.Create(IRobotLabelType.I_LT_MATERIAL, str2);
                if (label2 != null)
                {
                    IRobotMaterialData data = label2.Data as IRobotMaterialData;
                    if (data != null)
                    {
                        IRobotMaterialType materialType;
                        switch (family)
                        {
                            case MaterialFamily.Steel:
                                materialType = IRobotMaterialType.I_MT_STEEL;
                                break;

                            case MaterialFamily.Concrete:
                                materialType = IRobotMaterialType.I_MT_CONCRETE;
                                break;

                            default:
                                materialType = IRobotMaterialType.I_MT_STEEL;
                                break;
                        }
                        // Steelworks materials are accepted for both families, so they also appear
                        // in the concrete list.
                        if ((data.Type == materialType) || (data.Type == IRobotMaterialType.I_MT_STEELWORKS))
                        {
                            strArray2[index++] = str2;
                        }
                    }
                }
            }
            robotApp.Interactive = 1;
            // With zero matches, the function returns false before the trimmed copy is made.
            if (index <= 0)
            {
                return false;
            }
            // Copies the first index entries into an array of exactly that length, keeping their
            // order; for example, 5 labels with 2 matches give a 2-element result.
            availableMaterials = new string[index];
            while (index > 0)
            {
                availableMaterials[index - 1] = strArray2[index - 1];
                index--;
            }
            return true;
        }

        /// <summary>
        /// Looks up a section by name and writes its dimensions into section, converted with Base
        /// for the Robot interface. Returns false only when the fallback label cannot be created.
        /// It returns true even if no section data was obtained, and section is then left
        /// unchanged.
        /// </summary>
        private static bool LoadSectionData(SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType, string sectionName)
        {
            IRobotBarSectionData data = null;
            bool flag = true;
            robotApp.Interactive = 0;
            // In reference mode the model's own label is never used, so the section always comes
            // from the database through the default label.
            if ((defType != IRJointConnectionDefType.I_JCDT_REFERENCE) && robotApp.Project.Structure.Labels.IsAvailable(IRobotLabelType.I_LT_BAR_SECTION, sectionName))
            {
                IRobotLabel label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, sectionName);
                if (label != null)
                {
                    data = label.Data as IRobotBarSectionData;
                    flag = false;
                }
            }
            if (flag)
            {
                // A label is created under the model's default section name, and its data is then
                // overwritten with the named section from the database.
                string @default = robotApp.Project.Structure.Labels.GetDefault(IRobotLabelType.I_LT_BAR_SECTION);
                IRobotLabel label2 = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, @default);
                if (label2 == null)
                {
                    // Interactive must be restored on this early return too, or Robot stays
                    // non-interactive.
                    robotApp.Interactive = 1;
                    return false;
                }
                data = label2.Data as IRobotBarSectionData;
                data.LoadFromDBase(sectionName);
            }
            robotApp.Interactive = 1;
            if (data != null)
            {
                section.Dimens.h = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_H), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.b = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                // Both b and bf are taken from the same B value, and both b2 and bf2 from B2.
                section.Dimens.bf = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.b2 = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.bf2 = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.tw = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_TW), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.tf = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_TF), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.r = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_R), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.Dimens.r2 = units.Base(data.GetValue(IRobotBarSectionDataValue.I_BSDV_R2), REXUnits.EnumUnits.Dimensions_SectionDim, REXInterfaceType.REX_INTERFACE_ROBOT);
                section.shapeType = (int) data.ShapeType;
            }
            return true;
        }

        /// <summary>
        /// Loads the section named in section.name and fills its dimensions in base units. Standard
        /// values are used, or per-end nonstandard values for a tapered section when the bar or
        /// reference context allows. Returns false only when the fallback label cannot be created.
        /// </summary>
        private static bool LoadSectionData(ref SectionParams section, int node, int barNumber, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            IRobotBarSectionData data = null;
            bool flag = true;
            robotApp.Interactive = 0;
            if (robotApp.Project.Structure.Labels.IsAvailable(IRobotLabelType.I_LT_BAR_SECTION, section.name))
            {
                IRobotLabel label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, section.name);
                if (label != null)
                {
                    data = label.Data as IRobotBarSectionData;
                    flag = false;
                }
            }
            if (flag)
            {
                // When the model has no label with this name, a label with an empty name is
                // created and its data is loaded from the database under section.name.
                IRobotLabel label2 = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, "");
                if (label2 == null)
                {
                    robotApp.Interactive = 1;
                    return false;
                }
                data = label2.Data as IRobotBarSectionData;
                data.LoadFromDBase(section.name);
            }
            if (data != null)
            {
                // Nonstandard values are read only when there are at least two entries and the end
                // can be resolved. That means reference mode, or both a node and a bar number
                // above zero. The overloads that pass 0, 0 therefore get standard dimensions
                // unless they are in reference mode.
                if ((data.NonstdCount > 1) && ((defType == IRJointConnectionDefType.I_JCDT_REFERENCE) || ((node > 0) && (barNumber > 0))))
                {
                    ReadNonstandardDimensions(ref section, node, barNumber, robotApp, units, defType, data);
                }
                else
                {
                    section.Dimens.h = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_H), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.b = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.bf = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.b2 = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.bf2 = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.tw = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_TW), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.tf = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_TF), REXUnits.EnumUnits.Dimensions_SectionDim);
                }
                // Radii and shape type always come from the main section data, in both branches.
                section.Dimens.r = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_R), REXUnits.EnumUnits.Dimensions_SectionDim);
                section.Dimens.r2 = units.BaseFromInterface(data.GetValue(IRobotBarSectionDataValue.I_BSDV_R2), REXUnits.EnumUnits.Dimensions_SectionDim);
                section.shapeType = (int) data.ShapeType;
            }
            robotApp.Interactive = 1;
            return true;
        }

        /// <summary>
        /// Uses the profile's section, material and bar number together with node, so a tapered
        /// section can be read at that node's end of the bar.
        /// </summary>
        public static bool ReadSectionData(int node, RJointProfile profile, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            if (profile == null)
            {
                return false;
            }
            section.name = profile.Section;
            section.materialName = profile.Material;
            return LoadSectionData(ref section, node, profile.BarNumber, robotApp, units, defType);
        }

        /// <summary>
        /// Passes node and bar 0, so nonstandard dimensions are only used in reference mode.
        /// </summary>
        public static bool ReadSectionData(RJointProfile profile, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            if (profile == null)
            {
                return false;
            }
            section.name = profile.Section;
            section.materialName = profile.Material;
            return LoadSectionData(ref section, 0, 0, robotApp, units, defType);
        }

        public static bool ReadSectionData(string sectionName, string material, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            section.name = sectionName;
            section.materialName = material;
            return LoadSectionData(ref section, 0, 0, robotApp, units, defType);
        }

        /// <summary>
        /// Picks the nonstandard entry at the bar end that meets the joint and copies its values
        /// into section.Dimens, overwriting what the caller read. In reference mode no bar is
        /// fetched, and the end at position 0 is always sought.
        /// </summary>
        private static void ReadNonstandardDimensions(ref SectionParams section, int node, int barNumber, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType, IRobotBarSectionData sectionData)
        {
            RobotBar bar = null;
            if (defType != IRJointConnectionDefType.I_JCDT_REFERENCE)
            {
                RobotBarServer bars = robotApp.Project.Structure.Bars;
                bar = bars.Get(barNumber) as RobotBar;
            }
            IRobotBarSectionNonstdData data = null;
            for (int j = 1; j <= sectionData.NonstdCount; j++)
            {
                data = sectionData.GetNonstd(j);
                if (data != null)
                {
                    // In reference mode bar stays null; the || and && short-circuit here, so bar
                    // is never dereferenced.
                    bool atStart = (defType == IRJointConnectionDefType.I_JCDT_REFERENCE) || (bar.StartNode == node);
                    bool reversed = (defType != IRJointConnectionDefType.I_JCDT_REFERENCE) && bar.ReversedSection;
                    // The position is 0.0 when exactly one of atStart and reversed is true, and
                    // 1.0 otherwise. For example, if node is the bar's end node and the section is
                    // reversed, then false != true gives 0.0. If it is the end node without
                    // reversal, the result is 1.0.
                    double position = (atStart != reversed) ? 0.0 : 1.0;
                    // Positions are compared for exact equality. If no entry matches, the loop
                    // ends and the last entry fetched is used.
                    if (data.Position == position)
                    {
                        break;
                    }
                }
            }
            if (data == null)
            {
                return;
            }
            // The first value maps to h, the second to all four widths, the third to tf and the
            // fourth to tw.
            section.Dimens.h = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE1), REXUnits.EnumUnits.Dimensions_SectionDim);
            section.Dimens.b = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE2), REXUnits.EnumUnits.Dimensions_SectionDim);
            section.Dimens.bf = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE2), REXUnits.EnumUnits.Dimensions_SectionDim);
            section.Dimens.b2 = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE2), REXUnits.EnumUnits.Dimensions_SectionDim);
            section.Dimens.bf2 = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE2), REXUnits.EnumUnits.Dimensions_SectionDim);
            section.Dimens.tw = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE4), REXUnits.EnumUnits.Dimensions_SectionDim);
            section.Dimens.tf = units.BaseFromInterface(data.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_VALUE3), REXUnits.EnumUnits.Dimensions_SectionDim);
            // Height is increased by two flange thicknesses: a first value of 0.30 with tf = 0.01
            // gives h = 0.32.
            section.Dimens.h += 2.0 * section.Dimens.tf;
        }

        /// <summary>
        /// Selects which Robot material type LoadMaterials accepts.
        /// </summary>
        private enum MaterialFamily
        {
            Steel,
            Concrete
        }
    }
}

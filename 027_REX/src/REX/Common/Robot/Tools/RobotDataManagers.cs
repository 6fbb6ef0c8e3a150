/*
 * Reads steel profile data and material lists out of a running Robot model through its automation
 * API. The public ReadSectionData overloads fill the name and material of a caller's
 * SectionParams, then pass it to a private worker. The worker finds the section, either as a label
 * already in the structure or by loading it from the profile database. It then converts its
 * dimensions into base units and writes them into section.Dimens and shapeType. The material
 * loaders filter the structure's material labels by type. Each routine switches Robot's
 * Interactive flag to 0 while it queries labels and sets it back to 1 before it returns a value.
 */
using System;
using System.Collections.Generic;
using RobotOM;
using System.Windows.Forms;
using System.IO;
using REX.Common;

namespace REX.Common.Robot.Tools
{
    /// <summary>
    /// Contains methods used to load different data from Robot application.
    /// </summary>
    public class RobotDataManagers
    {
        /// <summary>
        /// Gets the strengthing profile form profiles database, using name.
        /// </summary>
        /// <param name="sectionName">Name of the profile.</param>
        /// <param name="material"></param>
        /// <param name="section">The structure containing the profile data.</param>
        /// <param name="robotApp">IRobotApplication</param>
        /// <param name="units">REXUnits</param>
        /// <param name="defType"></param>
        /// <returns>If an error apperars, in method is false.</returns>
        public static bool ReadSectionData(string sectionName, string material, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            // The name and material are written into the caller's object first because the worker
            // looks the section up only by section.name.
            section.name = sectionName;
            section.materialName = material;

            // Node and bar 0 mean that, for a section with more than one nonstandard part, the
            // worker only takes the per-part branch when defType is I_RJCDT_NONE.
            return ReadSectionData(ref section, 0, 0, robotApp, units, defType);
        }

        /// <summary>
        /// Gets the strengthing profile form profiles database, using RConnProfile.
        /// </summary>
        /// <param name="profile">RConnProfile</param>
        /// <param name="section">The structure containing the profile data.</param>
        /// <param name="robotApp">IRobotApplication</param>
        /// <param name="units">REXUnits</param>
        /// <param name="defType"></param>
        /// <returns></returns>
        public static bool ReadSectionData(RJointProfile profile, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            // A null profile returns false before section or the Robot application is touched.
            if (profile == null)
                return false;

            section.name = profile.Section;
            section.materialName = profile.Material;

            return ReadSectionData(ref section, 0, 0, robotApp, units, defType);
        }

        /// <summary>
        /// Gets the strengthing profile form profiles database, using node, profile and robot application.
        /// </summary>
        /// <param name="node">The ID of the structure node</param>
        /// <param name="profile">RConnProfile</param>
        /// <param name="section">The structure containing the profile data.</param>
        /// <param name="robotApp">IRobotApplication</param>
        /// <param name="units">REXUnits</param>
        /// <param name="defType"></param>
        /// <returns></returns>
        public static bool ReadSectionData(int node, RJointProfile profile, ref SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            if (profile == null)
                return false;

            section.name = profile.Section;
            section.materialName = profile.Material;

            // Passing the node and the profile's bar number lets the worker pick the nonstandard
            // part that sits at that node's end of the bar.
            return ReadSectionData(ref section, node, profile.BarNumber, robotApp, units, defType);
        }

        /// <summary>
        /// Worker shared by the public overloads: resolves section.name to Robot section data,
        /// fills section.Dimens in base units and section.shapeType, and returns false only when a
        /// fallback label cannot be created. When no section data is obtained it still returns true
        /// and leaves the dimensions as they were.
        /// </summary>
        private static bool ReadSectionData(ref SectionParams section, int node, int bar, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType)
        {
            IRobotBarSectionData sectionData = null;
            bool isAvailable = true;

            // Robot's interactive mode is switched off while labels are queried and set back to 1
            // before returning.
            robotApp.Interactive = 0;

            // A section label that already exists in the structure is preferred; clearing the flag
            // below skips the database load.
            if (robotApp.Project.Structure.Labels.IsAvailable(IRobotLabelType.I_LT_BAR_SECTION, section.name))
            {
                IRobotLabel section_label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, section.name);
                if (section_label != null)
                {
                    sectionData = section_label.Data as IRobotBarSectionData;
                    isAvailable = false;
                }
            }

            if (isAvailable)
            {
                // Otherwise a label with an empty name is created as a carrier, and its data is
                // filled from the profile database by section name.
                IRobotLabel defaultSection_label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, "");
                if (defaultSection_label == null)
                {
                    // Interactive mode is restored before this early return, as it is on the
                    // normal exit.
                    robotApp.Interactive = 1;
                    return false;
                }

                sectionData = defaultSection_label.Data as IRobotBarSectionData;
                sectionData.LoadFromDBase(section.name);
            }

            // If the label data is not IRobotBarSectionData, section keeps its previous
            // dimensions.
            if (sectionData != null)
            {
                // The per-part branch is taken for sections with several nonstandard parts, either
                // when defType is I_RJCDT_NONE or when a real node and bar were given. With
                // defType set but node or bar 0, the standard values below are used instead.
                if (sectionData.NonstdCount > 1 && (defType == IRJointConnectionDefType.I_RJCDT_NONE || (node > 0 && bar > 0)))
                {
                    RobotBar s_bar = null;
                    // The bar is fetched only when defType is not I_RJCDT_NONE. In the
                    // I_RJCDT_NONE case every test below short-circuits before s_bar is read.
                    if (defType != IRJointConnectionDefType.I_RJCDT_NONE)
                    {
                        RobotStructure structure = robotApp.Project.Structure;
                        s_bar = structure.Bars.Get(bar) as RobotBar;
                    }

                    IRobotBarSectionNonstdData nonstdData = null;
                    // Parts are numbered from 1. A break keeps the matching part in nonstdData. If
                    // nothing matches, nonstdData holds whatever GetNonstd returned for the last
                    // index.
                    for (int i = 1; i <= sectionData.NonstdCount; i++)
                    {
                        nonstdData = sectionData.GetNonstd(i);
                        if (nonstdData != null)
                        {
                            // Position 0 or 1 is chosen from the node's end and the bar's
                            // reversal. At the start node, a normal bar takes position 0 and a
                            // reversed bar takes 1. At the other node, a normal bar takes 1 and a
                            // reversed bar takes 0. With I_RJCDT_NONE the first part at position 0
                            // is taken.
                            if (defType == IRJointConnectionDefType.I_RJCDT_NONE || s_bar.StartNode == node)
                            {
                                if (defType == IRJointConnectionDefType.I_RJCDT_NONE || !s_bar.ReversedSection)
                                {
                                    if (nonstdData.Position == 0)
                                        break;
                                }
                                else
                                {
                                    if (nonstdData.Position == ((double)1))
                                        break;
                                }
                            }
                            else
                            {
                                if (!s_bar.ReversedSection)
                                {
                                    if (nonstdData.Position == ((double)1))
                                        break;
                                }
                                else
                                {
                                    if (nonstdData.Position == 0)
                                        break;
                                }
                            }
                        }
                    }

                    if (nonstdData != null)
                    {
                        // The part's ZI value becomes the height, and its YI value becomes all
                        // four widths (b, bf, b2, bf2). T becomes the web thickness and A the
                        // flange thickness.
                        section.Dimens.h = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_ZI), REXUnits.EnumUnits.Dimensions_SectionDim); //vert
                        section.Dimens.b = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_YI), REXUnits.EnumUnits.Dimensions_SectionDim);//hor
                        section.Dimens.bf = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_YI), REXUnits.EnumUnits.Dimensions_SectionDim);//hor
                        section.Dimens.b2 = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_YI), REXUnits.EnumUnits.Dimensions_SectionDim);//hor
                        section.Dimens.bf2 = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_YI), REXUnits.EnumUnits.Dimensions_SectionDim);//hor
                        section.Dimens.tw = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_T), REXUnits.EnumUnits.Dimensions_SectionDim);
                        section.Dimens.tf = units.BaseFromInterface(nonstdData.GetValue(IRobotBarSectionNonstdDataValue.I_BSNDV_A), REXUnits.EnumUnits.Dimensions_SectionDim);

                        // The stored height is widened by both flange thicknesses. For example, if
                        // ZI converts to 200 and A to 10, h becomes 200 + 2*10 = 220.
                        section.Dimens.h += 2 * section.Dimens.tf;
                    }
                }
                else
                {
                    // Single-part sections read H, B, B2, TW and TF straight from the section
                    // data. B fills both b and bf, and B2 fills both b2 and bf2.
                    section.Dimens.h = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_H), REXUnits.EnumUnits.Dimensions_SectionDim);   //vert
                    section.Dimens.b = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim);   //hor
                    section.Dimens.bf = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim);   //hor
                    section.Dimens.b2 = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim);   //hor
                    section.Dimens.bf2 = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim);   //hor
                    section.Dimens.tw = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_TW), REXUnits.EnumUnits.Dimensions_SectionDim);
                    section.Dimens.tf = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_TF), REXUnits.EnumUnits.Dimensions_SectionDim);
                }
                // Radii and shape type always come from the main section data, whichever branch
                // filled the other dimensions.
                section.Dimens.r = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_R1), REXUnits.EnumUnits.Dimensions_SectionDim);
                section.Dimens.r2 = units.BaseFromInterface(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_R2), REXUnits.EnumUnits.Dimensions_SectionDim);
                section.shapeType = (int)sectionData.ShapeType;
            }

            robotApp.Interactive = 1;
            return true;
        }

        /// <summary>
        /// Variant that takes the label name separately. It uses an existing label only when
        /// defType is not I_RJCDT_NONE. Otherwise it creates the structure's default section label
        /// and loads the named profile into it. Values are converted with units.Base for the user
        /// interface, and Interactive is restored before they are read.
        /// </summary>
        private static bool ReadSectionData(SectionParams section, RobotApplication robotApp, REXUnits units, IRJointConnectionDefType defType, string label)
        {
            IRobotBarSectionData sectionData = null;
            bool isNull = true;

            robotApp.Interactive = 0;

            if (defType != IRJointConnectionDefType.I_RJCDT_NONE)
            {
                string nume = label;
                if (robotApp.Project.Structure.Labels.IsAvailable(IRobotLabelType.I_LT_BAR_SECTION, nume))
                {
                    IRobotLabel section_label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, nume);
                    if (section_label != null)
                    {
                        sectionData = section_label.Data as IRobotBarSectionData;
                        isNull = false;
                    }
                }
            }

            if (isNull)
            {
                // The default section label's name is used as the carrier here instead of an empty
                // name.
                string nume = (string)robotApp.Project.Structure.Labels.GetDefault(IRobotLabelType.I_LT_BAR_SECTION);
                IRobotLabel defaultSection_label = robotApp.Project.Structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, nume);
                if (defaultSection_label == null)
                {
                    robotApp.Interactive = 1;
                    return false;
                }

                sectionData = defaultSection_label.Data as IRobotBarSectionData;
                sectionData.LoadFromDBase(label);
            }

            robotApp.Interactive = 1;

            if (sectionData != null)
            {
                section.Dimens.h = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_H), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.b = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.bf = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.b2 = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.bf2 = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_B2), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.tw = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_TW), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.tf = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_TF), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);

                section.Dimens.r = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_R1), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);
                section.Dimens.r2 = units.Base(sectionData.GetValue(IRobotBarSectionDataValue.I_BSDV_R2), REXUnits.EnumUnits.Dimensions_SectionDim, Autodesk.REX.Common.REXInterfaceType.INTRF_USER);

                section.shapeType = (int)sectionData.ShapeType;
            }

            return true;
        }

        /// <summary>
        /// Determines whether the profile with a given type of channel.
        /// </summary>
        /// <param name="m_Section">The structure containing the profile data.</param>
        /// <returns></returns>
        public static bool IsChannelProfile(SectionParams m_Section)
        {
            // The numbers compare against the (int)ShapeType value that ReadSectionData stores, so
            // this test only means something after a section has been read.
            switch (m_Section.shapeType)
            {
                case 37: //I_SST_UNP
                case 38: //I_SST_UNE
                case 39: //I_SST_CEE
                case 40: //I_SST_CHAN
                case 1102: //I_SST_LIP
                case 1202: //I_SST_SIG
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Determines whether the profile with a given type is isosceles.
        /// </summary>
        /// <param name="m_Section">The structure containing the profile data.</param>
        /// <returns></returns>
        public static bool IsIsoscelesProfile(SectionParams m_Section)
        {
            // Compares height and width with a 1e-12 tolerance. h = 0.1 and b = 0.1 give true; h =
            // 0.1 and b = 0.08 give false.
            if (System.Math.Abs(m_Section.Dimens.h - m_Section.Dimens.b) < 1e-12)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Gets the available steel materials existing in the current Robot structure.
        /// </summary>
        /// <param name="AvailableMaterials">List of string</param>
        /// <param name="RobotApp">IRobotApplication</param>
        /// <returns>True in case the available data was found, and false in the converse case.</returns>
        public static bool LoadSteelMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp)
        {
            return LoadMaterials(ref AvailableMaterials, RobotApp, MaterialCategory.Steel);
        }

        /// <summary>
        /// Gets the available concrete materials existing in the current Robot structure.
        /// </summary>
        /// <param name="AvailableMaterials">List of string</param>
        /// <param name="RobotApp">IRobotApplication</param>
        /// <returns>True in case the available data was found, and false in the converse case.</returns>
        public static bool LoadConcreteMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp)
        {
            return LoadMaterials(ref AvailableMaterials, RobotApp, MaterialCategory.Concrete);
        }

        private enum MaterialCategory { Steel, Concrete };
        /// <summary>
        /// Collects the names of material labels whose type matches the category, or is glulam,
        /// into AvailableMaterials. It returns false when none match.
        /// </summary>
        private static bool LoadMaterials(ref string[] AvailableMaterials, RobotApplication RobotApp, MaterialCategory type_material)
        {
            // If no material matches, this one-entry placeholder is what the caller keeps
            // alongside the false result.
            AvailableMaterials = new string[1] { "default" };
            RobotApp.Interactive = 0;

            // List of all available Robot materials.
            RobotLabelServer labelServer = RobotApp.Project.Structure.Labels;

            // Of this list, are selected only those with the requested type
            // (steel or concrete) or with the following type:
            // - I_MT_GLULAM
            RobotNamesArray AvailableNames = labelServer.GetAvailableNames(IRobotLabelType.I_LT_MATERIAL);
            int count = AvailableNames.Count;
            // The scratch array is sized for every available name. count_names tracks how many
            // slots are filled.
            string[] AvailableNames_aux = new string[count];
            int count_names = 0;
            string aux_name;
            IRobotLabel aux_label;
            IRobotMaterialData aux_data;
            for (int i = 1; i <= count; i++)
            {
                aux_name = AvailableNames.Get(i);
                aux_label = labelServer.Create(IRobotLabelType.I_LT_MATERIAL, aux_name);
                if (aux_label != null)
                {
                    aux_data = aux_label.Data as IRobotMaterialData;
                    if (aux_data != null)
                    {
                        IRobotMaterialType materialType;
                        // Any category other than Concrete falls through to steel.
                        switch (type_material)
                        {
                            case MaterialCategory.Steel:
                            default:
                                materialType = IRobotMaterialType.I_MT_STEEL;
                                break;
                            case MaterialCategory.Concrete:
                                materialType = IRobotMaterialType.I_MT_CONCRETE;
                                break;
                        }
                        // Glulam materials are accepted for both the steel and the concrete lists.
                        if (aux_data.Type == materialType || aux_data.Type == IRobotMaterialType.I_MT_GLULAM)
                        {
                            AvailableNames_aux[count_names++] = aux_name;
                        }
                    }
                }
            }

            RobotApp.Interactive = 1;

            // and copied into the list that will be used by UI.
            if (count_names > 0)
            {
                // The result is trimmed to the matched count. The backward loop still copies each
                // name to the same index, so with 5 names and 2 matches, slots 1 and 0 are filled
                // from AvailableNames_aux[1] and [0].
                AvailableMaterials = new string[count_names];
                for (; count_names > 0; count_names--)
                {
                    AvailableMaterials[count_names - 1] = AvailableNames_aux[count_names - 1];
                }
            }
            else
            {
                // AvailableMaterials keeps the "default" placeholder set at the start.
                return false;
            }
            return true;
        }
    }
}

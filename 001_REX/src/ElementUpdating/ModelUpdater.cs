/*
 * Pushes edits made on synchronisation model objects (RefLevel, RefFamilyInstance, RefFloor,
 * RefWall) back onto the matching Revit elements in the active document. The constructor builds a
 * unit converter and a RevitModelConverter around the family converter it is given. Each update
 * method finds the Revit element through RevitModelConverter by the reference object's UnId,
 * resolves the new value or type, and assigns it. Every public update method returns either eOK or
 * eNOT_UPDATED, and any exception thrown inside is swallowed into eNOT_UPDATED, so callers must
 * check the return code rather than catch.
 */
using System.Collections.Generic;

using Autodesk.Revit;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Structure;

using REX.Common;
using REX.Common.Revit;
using REX.Common.Revit.Geometry;
using REX.Common.Geometry;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Settings;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rvt;
using App.Conversion;


namespace ElementUpdating
{
    class ModelUpdater
    {
        #region members
        Application m_revit;
        
        //Factories, Converters, Generators
        RVTFamilyConverter m_rvtFamConverter;
        SynRevitUnitConverter m_rvtUnitConverter;
        /// <summary>
        /// Finds Revit elements by UnId and finds or creates floor and wall types; it is built with
        /// the same rvtFC reference that is kept in m_rvtFamConverter.
        /// </summary>
        RevitModelConverter REXDocControl;
        /// <summary>
        /// Used only by the fallback type search in UpdateFloorType and UpdateWallType.
        /// </summary>
        Document m_document;

        #endregion

        #region constructor def
        public ModelUpdater(ref Application revit, ref ExternalCommandData commandData ,ref RVTFamilyConverter rvtFC)
        {
            m_revit = revit;
            m_rvtFamConverter = rvtFC;
            // Clean() runs on the family converter's settings before RevitModelConverter is given
            // the same converter below.
            m_rvtFamConverter.Settings.Clean();
            m_rvtUnitConverter = new SynRevitUnitConverter(m_revit);
            REXDocControl = new RevitModelConverter(m_revit, ref commandData, ref rvtFC);

            // Captured once, so if another document becomes active later this field still refers
            // to the one active at construction.
            m_document = commandData.Application.ActiveUIDocument.Document;
        }
        #endregion

        #region UPDATE PARAMETERS

        /// <summary>
        /// Update Level parameters. Elevation
        /// </summary>
        /// <param name="refLevelElem"></param>
        /// <returns></returns>
        public Update_Errors UpdateLevelElevation(ref RefLevel refLevelElem)
        {
            // ConvertToApi divides by 0.3048, so a model elevation of 3.048 is written as 10 feet;
            // if FindLevel yields null or Revit rejects the value, the exception ends in
            // eNOT_UPDATED.
            try
            {
                Level rvtLevelElem = REXDocControl.FindLevel(refLevelElem.UnId);
                rvtLevelElem.Elevation = m_rvtUnitConverter.ConvertToApi(refLevelElem.m_elevation);
                return Update_Errors.eOK;
            }
            catch
            {
                return Update_Errors.eNOT_UPDATED;
            }

          
        }

        /// <summary>
        /// Update Level parameters. Name
        /// </summary>
        /// <param name="refLevelElem"></param>
        /// <returns></returns>
        public Update_Errors RenameLevel(ref RefLevel refLevelElem)
        {
            try
            {
                Level rvtLevelElem = REXDocControl.FindLevel(refLevelElem.UnId);
                // The cleaned name is stored back on the reference object before Revit is touched,
                // so the caller sees the cleaned name even if the rename below throws.
                refLevelElem.LevelName = m_rvtUnitConverter.CleanRvtName(refLevelElem.LevelName);
                rvtLevelElem.Name = refLevelElem.LevelName;
                return Update_Errors.eOK;
            }
            catch
            {
                return Update_Errors.eNOT_UPDATED;
            }

           
        }

        #region Change Family type

        /// <summary>
        /// Update FamilyInstance parameters. Change Material type
        /// </summary>
        /// <param name="refFamElem"></param>
        /// <returns></returns>
        public Update_Errors UpdateFamilyMaterial(ref RefFamilyInstance refFamElem)
        {
            try
            {
                FamilyInstance rvtFamElem = REXDocControl.FindFamilyInstance(refFamElem.UnId);

                // The material parameter is looked up by name in a fixed order, Column Material,
                // then Beam Material, then Material, and the first one found is used.
                Parameter parameter = REXDocControl.FindParameterByName(rvtFamElem,"Column Material");
                if (parameter == null)
                    parameter = REXDocControl.FindParameterByName(rvtFamElem, "Beam Material");
                if(parameter == null)
                parameter = REXDocControl.FindParameterByName(rvtFamElem, "Material");

                // With no material type on the reference object nothing is written and the method
                // still reports eOK.
                if (refFamElem.MaterialFT.ft != null)
                {
                    // If the converter returns null here, reading Id throws and the catch reports
                    // eNOT_UPDATED.
                    Element rvtMaterialElem = m_rvtFamConverter.GetElement(refFamElem.MaterialFT.ft ,ECategoryType.eMaterial);
                    ElementId rvtMaterialId = rvtMaterialElem.Id;

                    if (parameter != null)
                        parameter.Set(rvtMaterialId);
                    else
                        return Update_Errors.eNOT_UPDATED;
                }

                return Update_Errors.eOK;
            }
            catch
            {
                return Update_Errors.eNOT_UPDATED;
            }

            
        }
         
        /// <summary>
        /// Update FamilyInstance parameters. Change Type
        /// </summary>
        /// <param name="refFamElem"></param>
        /// <returns></returns>
        public Update_Errors UpdateFamilySymbol(ref RefFamilyInstance refFamElem)
        {
            try
            {
                 FamilyInstance rvtFamElem = REXDocControl.FindFamilyInstance(refFamElem.UnId);

                // Starts as a plain section and is replaced by a copy only when ft is exactly one
                // of the two section types below; a null ft throws at the first GetType and ends
                // in eNOT_UPDATED.
                REXFamilyType_Section famSection = new REXFamilyType_Section();

                // GetType().Equals matches the exact runtime type only, so a subclass of either
                // section type keeps the plain section.
                if (refFamElem.SectionFT.ft.GetType().Equals(typeof(REXFamilyType_DBSection)))
                {
                    famSection = new REXFamilyType_DBSection(refFamElem.SectionFT.ft as REXFamilyType_DBSection);
                }

                if (refFamElem.SectionFT.ft.GetType().Equals(typeof(REXFamilyType_ParamSection)))
                {
                    famSection = new REXFamilyType_ParamSection(refFamElem.SectionFT.ft as REXFamilyType_ParamSection);                
                }

                // ElementType comes from the Revit instance, not the reference: braces are
                // resolved as beams, and any other structural type leaves ElementType as it was on
                // the section.
                switch (rvtFamElem.StructuralType)
                            {
                                case StructuralType.Column:
                                famSection.ElementType = EElementType.eCOLUMN;
                                break;

                                case StructuralType.Beam:
                                famSection.ElementType = EElementType.eBEAM;
                                break;

                                case StructuralType.Brace:
                                famSection.ElementType = EElementType.eBEAM;
                                break;
                            }


                // The section is tried as a structural column type first and as a structural
                // framing type only when that lookup returns null.
                Element rvtFamilyElem = m_rvtFamConverter.GetElement(famSection, ECategoryType.eSTRUCTURAL_COLUMN);

                if(rvtFamilyElem == null)
                    rvtFamilyElem = m_rvtFamConverter.GetElement(famSection, ECategoryType.eSTRUCTURAL_FRAMING);

                if (rvtFamilyElem == null)
                    return Update_Errors.eNOT_UPDATED;
                

                FamilySymbol rvtFamilySymbol = rvtFamilyElem as FamilySymbol;

                rvtFamElem.Symbol = rvtFamilySymbol;
                
                return Update_Errors.eOK;

             
            }
               
            catch
            {
                return Update_Errors.eNOT_UPDATED;
            }
            
           
        }
        #endregion

        #region Floor
        public Update_Errors UpdateFloorType(ref RefFloor refFloElem)
        {
            try
            {
                Floor rvtFloorElem = REXDocControl.FindFloor(refFloElem.UnId);
                // The type is resolved in three steps: an existing matching type, then
                // FindOrCreateFloorType, which receives the reference's floorType by ref, then the
                // first FloorType in the document.
                FloorType rvtFloorType = REXDocControl.FindHostObjAttributes(refFloElem.floorType) as FloorType;

                if (rvtFloorType == null)
                {
                    rvtFloorType = REXDocControl.FindOrCreateFloorType(ref refFloElem.floorType);
                }
                    

                if (rvtFloorType == null)
                {
                    // Reset followed by one MoveNext positions the enumerator on the first
                    // FloorType the filter yields; no matching by name or layers is done at this
                    // step.
                    IEnumerator<Element> enumerator = REXGeomUtility.FilterElements(m_document, typeof(FloorType)).GetEnumerator();
                    enumerator.Reset();
                    enumerator.MoveNext();
                    rvtFloorType = enumerator.Current as FloorType;
                }

                if (rvtFloorType != null)
                {
                    rvtFloorElem.FloorType = rvtFloorType;
                    return Update_Errors.eOK;
                }
                return Update_Errors.eNOT_UPDATED;

            }
            catch
            {
                return Update_Errors.eNOT_UPDATED;
            }
        }
        #endregion
        #region wall
        public Update_Errors UpdateWallType(ref RefWall refWallElem)
        {
            try
            {
                Wall rvtWallElem = REXDocControl.FindWall(refWallElem.UnId);
                // Same three-step resolution as UpdateFloorType: an existing matching type, then
                // FindOrCreateWallType, then the first WallType in the document.
                WallType rvtWallType = REXDocControl.FindHostObjAttributes(refWallElem.wallType) as WallType;
                
                if (rvtWallType == null)
                {
                    rvtWallType = REXDocControl.FindOrCreateWallType(ref refWallElem.wallType);
                }
               
                if(rvtWallType == null)
                {
                    // Only the first WallType the filter yields is read, whatever its structure.
                    IEnumerator<Element> enumerator = REXGeomUtility.FilterElements(m_document, typeof(WallType)).GetEnumerator();
                    enumerator.Reset();
                    enumerator.MoveNext();
                    rvtWallType = enumerator.Current as WallType;
                }

                if (rvtWallType != null)
                {
                    rvtWallElem.WallType = rvtWallType;
                    return Update_Errors.eOK;
                }
                return Update_Errors.eNOT_UPDATED;

            }
            catch
            {
                return Update_Errors.eNOT_UPDATED;
            }
        }


        #endregion

        #endregion
    }
}

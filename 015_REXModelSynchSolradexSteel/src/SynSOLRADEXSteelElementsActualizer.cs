/*
 * Synchronises a reference model into the drawing in fixed stages. First it collects and creates
 * the sections needed by instances being created or having their section changed, then the
 * materials, then the families of instances being created. Each created name is written back into
 * a shared table. Only after that does it create, erase or update each instance, and finally it
 * creates the groups marked for creation. The order matters because the creator and updater read
 * names from the same table objects. Each outcome is recorded as a failure flag on the instance,
 * not as a return value.
 */
using System;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Core;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rvt;
using Autodesk.REX.Common;
using RBCTCOMSERVERLib;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelElementsActualizer
    {
        private IRbctAutoCAD m_AutoCad;
        private IRbctRcad m_RCAD;
        SynSOLRADEXSteelUnitConverter m_converter;
        SynSOLRADEXSteelCreate m_creator;
        SynSOLRADEXSteelUpdate m_updater;
        SynSOLRADEXSteelUtils m_utils;
        SynSOLRADEXSteelSections m_sections;
        SynSOLRADEXSteelMaterials m_materials;
        SynSOLRADEXSteelFamilies m_families;

        public SynSOLRADEXSteelElementsActualizer(ref CadObjProxy A_Cad, ref REXFamilyConverter rfc, ref SynSOLRADEXSteelSections sections, ref SynSOLRADEXSteelFamilies families)
        {
            m_AutoCad = (IRbctAutoCAD)A_Cad.GetComAutoCAD();
            m_RCAD= (IRbctRcad)A_Cad.GetComRcad();
            // MEASUREMENT equal to 1 selects metric units for the converter, and any other value
            // selects imperial.
            short nMeasyrement = (short)m_AutoCad.ActiveDocument.GetVariable("MEASUREMENT");
            bool bMetric;
            if (nMeasyrement == 1)
                bMetric = true;
            else
                bMetric = false;
            m_converter = new SynSOLRADEXSteelUnitConverter(bMetric);
            string materialDictinary = "";
            // The default steel material for profiles is read from the material dictionary when
            // there is one. With no dictionary, the materials table is built with an empty default
            // name.
            RBCTCOMSERVERLib.IRbCSMaterialDictionary pDefDict=this.m_RCAD.GetSteelMaterialDictionary();
            if(pDefDict!=null)
                materialDictinary=pDefDict.GetDefaultMaterial(eRbCSObjectType.eRbCSObjectType_Profile);

            m_materials = new SynSOLRADEXSteelMaterials(materialDictinary);
            // The creator and updater are given this object's own materials table and the caller's
            // sections and families tables. Because these are the same table objects that Update
            // fills, the names written there are what those helpers look up.
            m_creator = new SynSOLRADEXSteelCreate(ref A_Cad, ref rfc, ref sections, ref m_materials, ref families);
            m_updater = new SynSOLRADEXSteelUpdate(ref A_Cad, ref rfc, ref sections, ref m_materials);
            m_sections = sections;
            m_families = families;
            m_utils = new SynSOLRADEXSteelUtils(ref A_Cad, ref rfc);
            // Families already in the project are read once, at construction time.
            m_utils.ReadFamiliesFromProject();
        }

        public void Update(ref ReferenceModel model, ISynchronizationProgress SynchProgress)
        {
             ////LOAD THE USEFUL SECTIONS.
             ////SECTIONS DICTIONARY.
            m_sections.Clear();
            Create_Errors cret;
            Update_Errors uret;
             for(int i=0; i< model.SizeFamInst(); i++)
            {
                RefFamilyInstance famInst = model.GetFamInstance(i);
                if (famInst.NeedsUpdate())
                {
                    if (famInst.Mark4Create || famInst.UpdateSection)
                    {
                        m_sections.Add(famInst.SectionFT.ft);
                    }
                }
            }
            SynchProgress.SetStage(EnumProgressStage.eCREATING_SECTIONS, m_sections.Count);
            for (int i=0; i< m_sections.Count;i++)
            {
                SynchProgress.Step();
                // Each collected section is created in the drawing, and the name returned is
                // stored at the same index, so lookups made by type later return that name.
                string this_f = m_utils.CreateSection(m_sections.GetSection(i).REXSectionDB);
                m_sections.SetSolradexName(i, this_f);
            }

            ////LOAD THE USEFUL MATERIALS.
            //MATERIAL DICTIONARY.
            m_materials.Clear();
            for (int i = 0; i < model.SizeFamInst(); i++)
            {
                RefFamilyInstance famInst = model.GetFamInstance(i);
                if (famInst.NeedsUpdate())
                {
                    // Materials are collected the same way, but the trigger is a material change
                    // instead of a section change.
                    if (famInst.Mark4Create || famInst.UpdateMaterial)
                    {
                        m_materials.Add(famInst.MaterialFT.ft);
                    }
                }
            }
            SynchProgress.SetStage(EnumProgressStage.eCREATING_MATERIALS, m_materials.Count);
            for (int i = 0; i < m_materials.Count; i++)
            {
                SynchProgress.Step();
                string this_f = m_utils.CreateMaterial (m_materials.GetMaterial(i).REXMaterial);
                m_materials.SetSolradexName(i, this_f);
            }
             ////LOAD THE USEFUL FAMILIES.
             ////FAMILIES DICTIONARY.
             m_families.Clear();
             for(int i=0; i< model.SizeFamInst(); i++)
            {
                RefFamilyInstance famInst = model.GetFamInstance(i);
                if (famInst.NeedsUpdate())
                {
                    // Families are only needed for new elements. This stage has no progress stage
                    // of its own and calls Step nothing.
                    if (famInst.Mark4Create)
                    {
                        m_families.Add(famInst.structuralType);
                    }
                }
            }
            for (int i=0; i< m_families.Count;i++)
            {
                 string this_f = m_utils.CreateFamily(m_families.GetFamily(i).m_structuralType);
                 m_families.SetSolradexName(i, this_f);
            }

            ////CREATE/UPDATE THE ELEMENTS.
            ////IDENTIFICATION OF THE ELEMENT'S TYPE AND THE DESIRED ACTION.
            SynchProgress.SetStage(EnumProgressStage.eUPDATING, model.SizeFamInst() + model.SizeGroups());
            for (int i = 0; i < model.SizeFamInst(); i++)
            {
                SynchProgress.Step();
                RefFamilyInstance famInst = null;
                try
                {
                    cret = Create_Errors.eNOT_CREATED;
                    uret = Update_Errors.eNOT_UPDATED;
                    famInst = model.GetFamInstance(i);
                    if (famInst.NeedsUpdate())
                    {
                        famInst.ReportReset();
                        // Creation is chosen first, then erasure, then in-place updates, so an
                        // instance marked both for create and for delete is only created.
                        if (famInst.Mark4Create)
                        {
                            //Mark4Create
                            cret=m_creator.CreateElement(ref famInst);
                            if (cret == Create_Errors.eNOT_CREATED)
                            {
                                famInst.CreationFailed = true;
                            }
                            // A missing section name counts both as a creation failure and as a
                            // section failure.
                            if (cret == Create_Errors.eNOT_CREATED_SECTION)
                            {
                                famInst.CreationFailed = true;
                                famInst.SectionUpdateFailed = true;
                            }
                        }
                        else if (famInst.Mark4Delete)
                        {
                            //Mark4Delete
                            uret = m_updater.EraseElement(ref famInst);
                            if (uret == Update_Errors.eNOT_UPDATED)
                            {
                                famInst.DeletionFailed = true;
                            }
                        }
                        else
                        {
                            ////To update
                            if (famInst.UpdateLevels)
                            {
                            }
                            if (famInst.UpdateLocation)
                            {
                            }
                            if (famInst.UpdateMaterial)
                            {
                                uret = m_updater.UpdateElementMaterial(ref famInst);
                                if (uret == Update_Errors.eNOT_UPDATED)
                                {
                                    famInst.MaterialUpdateFailed = true;
                                }
                            }
                            if (famInst.UpdateSection)
                            {
                                // The material and section updates are independent; both can run
                                // for one instance, and each sets its own failure flag.
                                uret = m_updater.UpdateElementSection(ref famInst);
                                if (uret == Update_Errors.eNOT_UPDATED)
                                {
                                    famInst.SectionUpdateFailed = true;
                                }
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                    // After an exception, the failure flags are set from the instance's marks in
                    // the same order of precedence as above. If the exception came from
                    // GetFamInstance itself, famInst is still null and no flag is set.
                    if (famInst != null)
                    {
                        if (famInst.Mark4Create)
                            famInst.CreationFailed = true;
                        else if (famInst.Mark4Delete)
                            famInst.DeletionFailed = true;
                        else
                        {
                            if (famInst.UpdateMaterial)
                                famInst.MaterialUpdateFailed = true;
                            if (famInst.UpdateSection)
                                famInst.SectionUpdateFailed = true;
                        }
                    }
                }
            }

            for (int i = 0; i < model.SizeGroups(); i++)
            {
                SynchProgress.Step();
                RefGroup refGroup = model.GetGroup(i);
                // Only groups marked for creation are acted on. They are handled after all
                // instances, because CreateGroup needs the handles stored when the members were
                // created.
                if (refGroup.NeedsUpdate())
                {
                    if (refGroup.Mark4Create)
                    {
                        //Mark4Create
                        this.m_creator.CreateGroup(ref refGroup);
                    }
                }
            }
        }
        
    }
}

/*
 * Pushes single-element changes from a reference model back to SOLRADEX steel profiles. Each
 * method turns the instance's unique ID string into a drawing ObjectID with HandleToObject and
 * loads the profile through the profile creator. Only when that load succeeds does it change the
 * material, change the section or erase the object. Names come from the sections and materials
 * objects the caller hands in; this class reads them but never fills them, so they must hold their
 * mappings before any update runs. A failed load, rejected input or any exception gives
 * eNOT_UPDATED.
 */
using System;

using Autodesk.REX.Common;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rvt;

using RBCTCOMSERVERLib;

using REX.ContentGenerator.Families;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelUpdate
    {
        private IRbctAutoCAD mAcad;
        private IRbctRcad mRcad;
        private SynSOLRADEXSteelUtils utils;
        private SynSOLRADEXSteelProfileCreator profCreator;
        private SynSOLRADEXSteelSections sections;
        private SynSOLRADEXSteelMaterials materials;

        /// <summary>
        /// The CAD proxy supplies the COM AutoCAD and Rcad interfaces, which the utils and profile
        /// creator built here use as well.
        /// </summary>
        public SynSOLRADEXSteelUpdate(ref CadObjProxy A_Cad,
                                ref REXFamilyConverter rfc, ref SynSOLRADEXSteelSections sections, ref SynSOLRADEXSteelMaterials materials)
        {
            mAcad = (IRbctAutoCAD)A_Cad.GetComAutoCAD();
            mRcad = (IRbctRcad)A_Cad.GetComRcad();
            utils = new SynSOLRADEXSteelUtils(ref A_Cad, ref rfc);
            profCreator = new SynSOLRADEXSteelProfileCreator(ref A_Cad);
            this.sections = sections;
            this.materials = materials;
        }

        public Update_Errors UpdateElementMaterial(ref RefFamilyInstance refFamInst)
        {
            try
            {
                int intRef = mAcad.ActiveDocument.HandleToObject(refFamInst.UnId.AsString()).ObjectID;
                SynSOLRADEXSteelProfile solradexProf = new SynSOLRADEXSteelProfile();

                if (profCreator.Load(ref solradexProf, intRef, false))
                {
                    // The looked-up material name is passed to Material as it is. There is no
                    // empty-name fallback like the one UpdateElementSection has.
                    solradexProf.m_material = materials.GetSOLRADEXName(refFamInst.MaterialFT.ft);
                    profCreator.Material((int)solradexProf.id, solradexProf.m_material);
                    return Update_Errors.eOK;
                }
            }
            catch (Exception ex) { }
            return Update_Errors.eNOT_UPDATED;
        }
        public Update_Errors UpdateElementSection(ref RefFamilyInstance refFamInst)
        {
            try
            {
                int intRef = mAcad.ActiveDocument.HandleToObject(refFamInst.UnId.AsString()).ObjectID;
                SynSOLRADEXSteelProfile solradexProf = new SynSOLRADEXSteelProfile();
                if (profCreator.Load(ref solradexProf, intRef, false))
                {
                    // A section is only pushed when the instance has a section family type and
                    // that type's material is steel; anything else leaves the profile untouched.
                    if (refFamInst.SectionFT.ft == null) return Update_Errors.eNOT_UPDATED;
                    if (refFamInst.SectionFT.ft.Material != EMaterial.eRC_Steel) return Update_Errors.eNOT_UPDATED;
                    solradexProf.m_section = sections.GetSOLRADEXName(refFamInst.SectionFT.ft);
                    // When the section has no registered SOLRADEX name, the profile name from the
                    // instance is used as a fallback.
                    if (solradexProf.m_section == "")
                    {
                        if (refFamInst.SectionFT.pi == null) return Update_Errors.eNOT_UPDATED; ;
                        solradexProf.m_section = refFamInst.SectionFT.pi.ProfileName;
                    }
                    profCreator.Section((int)solradexProf.id, solradexProf.m_section);
                    return Update_Errors.eOK;
                }
            }
            catch (Exception ex) { }
            return Update_Errors.eNOT_UPDATED;
        }

        public Update_Errors EraseElement(ref RefFamilyInstance refFamInst)
        {
            try
            {
                int intRef = mAcad.ActiveDocument.HandleToObject(refFamInst.UnId.AsString()).ObjectID;
                SynSOLRADEXSteelProfile solradexProf = new SynSOLRADEXSteelProfile();
                // Loading first confirms that the handle resolves to a profile the creator
                // accepts. Erase then receives the same ObjectID.
                if (profCreator.Load(ref solradexProf, intRef, false))
                {
                    profCreator.Erase(intRef);
                    return Update_Errors.eOK;
                }
            }
            catch (Exception ex) { }
            return Update_Errors.eNOT_UPDATED;
        }
    }
}

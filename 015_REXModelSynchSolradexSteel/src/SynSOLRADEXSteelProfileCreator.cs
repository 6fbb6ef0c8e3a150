/*
 * Creates, edits, loads and erases steel profile objects through the COM steel editor taken from
 * the CAD proxy. Each public method follows the same pattern. It creates a profile editor, then
 * either calls Create for a new object or SetId for an existing one, fetches its data, writes or
 * reads named attributes, calls Accept or Erase, and finishes with CloseEditor. Create picks the
 * straight or bent path from SynSOLRADEXSteelProfile.m_bend. Load fills the same profile type back
 * in and sets m_bend when the stored bulge is nonzero, so a loaded profile can be recreated. The
 * editor, data and attribute fields are per-call scratch state shared by all methods, so calls
 * must not overlap.
 */
using System;

using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Runtime;

using SOLRADEX;
using SOLRADEX.GardeTro;

using AutoCAD;
using REX.ContentGenerator;
using REX.ContentGenerator.PrimitiveParts;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelProfileCreator
    {
        RBCTCOMSERVERLib.IRbctAutoCAD m_bCad;
        RBCTCOMSERVERLib.IRbctRcad m_rcad;
        RBCTCOMSERVERLib.IRbctDbEditService m_dbEditService;
        RBCTCOMSERVERLib.IRbCSDbEditor m_dbEditor;

        RBCTCOMSERVERLib.IRbCSData data;
        RBCTCOMSERVERLib.IRbCSAttribute attr;

        RBCTCOMSERVERLib.IRbCSTools steelTools;

        public SynSOLRADEXSteelProfileCreator(ref Autodesk.REX.Common.CadObjProxy A_Cad)
        {
            m_bCad = (RBCTCOMSERVERLib.IRbctAutoCAD)A_Cad.GetComAutoCAD();
            m_rcad = (RBCTCOMSERVERLib.IRbctRcad)A_Cad.GetComRcad();
            m_dbEditService = m_rcad.GetDbEditService();
            // Steel tools are used only by Load, to map an id when mdlProfile is set.
            steelTools = (RBCTCOMSERVERLib.IRbCSTools)m_rcad.GetSteelTools();
        }
        /// <summary>
        /// Closes and releases the editor of the last call, if it was created.
        /// </summary>
        private void CloseEditor()
        {
            if (m_dbEditor != null)
            {
                m_dbEditor.Close();
                Marshal.ReleaseComObject(m_dbEditor);
                // Clearing the field lets the next call's CloseEditor skip an editor that was
                // already released.
                m_dbEditor = null;
            }
        }
        public bool Create(ref SynSOLRADEXSteelProfile profile)
        {
            if(!profile.m_bend)
                return CreateStraightProfile(ref profile);

            return CreateBendProfile(ref profile);
        }
        public bool CreateStraightProfile(ref SynSOLRADEXSteelProfile profile)
        {

            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                // Create makes a new object; the attributes written below go into it until Accept.
                m_dbEditor.Create();
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PRF_A_SEC");
                attr.SetStringValue("RBCS_PRF_P_SEC_TYPE", profile.m_section, -1);

                attr = data.GetAttribute("RBCS_A_FAM");
                attr.SetStringValue("RBCS_P_FAM_NAME", profile.m_family, -1);


                attr = data.GetAttribute("RBCS_PART_A_GENERAL");
                attr.SetStringValue("RBCS_P_MAT_NAME", profile.m_material, -1);


                // The material is written both to the general attribute above and to this define
                // attribute.
                attr = data.GetAttribute("RBCS_PRF_A_DEFINE");
                attr.SetDoubleValue("RBCS_PRF_P_LENGTH", profile.m_length, -1);
                attr.SetStringValue("RBCS_P_MAT_NAME", profile.m_material, -1);

                // The COM setters take plain double[3] arrays, so each point and vector is copied
                // component by component.
                double[] origin = { profile.m_orgin.X, profile.m_orgin.Y, profile.m_orgin.Z };
                double[] normal = { profile.m_normal.X, profile.m_normal.Y, profile.m_normal.Z };
                double[] direction = { profile.m_direction.X, profile.m_direction.Y, profile.m_direction.Z };

                attr.SetPoint3dValue("RBCS_REP_DEFINE_P_ORIGIN", origin, -1);
                attr.SetPoint3dValue("RBCS_REP_DEFINE_P_NORMAL", normal, -1);
                attr.SetPoint3dValue("RBCS_REP_DEFINE_P_DIRECTION", direction, -1);

                // m_offsetY goes to DX and m_offsetZ to DY; Load reads them back the same way, and
                // OffsetX and OffsetY write DX and DY directly.
                attr.SetDoubleValue("RBCS_PRF_P_DX", profile.m_offsetY, -1);
                attr.SetDoubleValue("RBCS_PRF_P_DY", profile.m_offsetZ, -1);
                attr.SetDoubleValue("RBCS_PRF_P_ROTATE", profile.m_rotate, -1);

                attr = null;
                // Accept commits the object and returns its id, which is written back into profile
                // through the ref parameter; if an exception occurs earlier, id keeps its old
                // value.
                profile.id = m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }

            CloseEditor();

            // Returns true whether or not Accept was reached.
            return true;
        }
        public bool CreateBendProfile(ref SynSOLRADEXSteelProfile profile)
        {

            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.Create();
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PRF_A_SEC");
                attr.SetStringValue("RBCS_PRF_P_SEC_TYPE", profile.m_section, -1);

                attr = data.GetAttribute("RBCS_A_FAM");
                attr.SetStringValue("RBCS_P_FAM_NAME", profile.m_family, -1);


                attr = data.GetAttribute("RBCS_PART_A_GENERAL");
                attr.SetStringValue("RBCS_P_MAT_NAME", profile.m_material, -1);


                attr = data.GetAttribute("RBCS_PRF_A_DEFINE");
                double[] origin = { profile.m_orgin.X, profile.m_orgin.Y, profile.m_orgin.Z };
                // Unlike the straight path, no length, direction or normal is written here; the
                // array named normal carries m_end.
                double[] normal = { profile.m_end.X, profile.m_end.Y, profile.m_end.Z };
                double[] mn = { profile.m_bendNormal.X, profile.m_bendNormal.Y, profile.m_bendNormal.Z};

                // Both multi-value parameters are sized to 2 before indexes 0 and 1 are written.
                attr.SetParamNum("RBCS_PART_MP_RESPOINT", 2);
                attr.SetParamNum("RBCS_PART_MP_RESDOUBLE", 2);
                // Point 0 is the origin carrying the bulge; point 1 is the end point, with bulge
                // 0.0.
                attr.SetPoint3dValue("RBCS_PART_MP_RESPOINT", origin, 0);
                attr.SetDoubleValue("RBCS_PART_MP_RESDOUBLE", profile.m_bulge, 0);

                attr.SetPoint3dValue("RBCS_PART_MP_RESPOINT", normal, 1);
                attr.SetDoubleValue("RBCS_PART_MP_RESDOUBLE", 0.0, 1);

                attr.SetPoint3dValue("RBCS_PRF_P_FULLPATH", mn, 2);

                attr.SetDoubleValue("RBCS_PRF_P_DX", profile.m_offsetY, -1);
                attr.SetDoubleValue("RBCS_PRF_P_DY", profile.m_offsetZ, -1);
                attr.SetDoubleValue("RBCS_PRF_P_ROTATE", profile.m_rotate, -1);

                attr = null;
                profile.id = m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }

            CloseEditor();

            return true;
        }

        /// <summary>
        /// Rotate, OffsetX, OffsetY, Material and Section each open an existing profile by id,
        /// change one parameter and call Accept; failures are swallowed and no result is reported.
        /// </summary>
        public void Rotate(int id, double rot)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PRF_A_DEFINE");
                attr.SetDoubleValue("RBCS_PRF_P_ROTATE", rot, -1);
                m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }
            CloseEditor();
        }
        /// <summary>
        /// Writes DX, the parameter Create fills from m_offsetY.
        /// </summary>
        public void OffsetX(int id, double dx)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PRF_A_DEFINE");
                attr.SetDoubleValue("RBCS_PRF_P_DX", dx, -1);
                m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }
            CloseEditor();
        }
        /// <summary>
        /// Writes DY, the parameter Create fills from m_offsetZ.
        /// </summary>
        public void OffsetY(int id, double dy)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PRF_A_DEFINE");
                attr.SetDoubleValue("RBCS_PRF_P_DY", dy, -1);
                m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }
            CloseEditor();
        }

        public void Material(int id, string mat)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PART_A_GENERAL");
                attr.SetStringValue("RBCS_P_MAT_NAME", mat, -1);
                m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }
            CloseEditor();
        }
        public void Section(int id, string sec)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_PRF_A_SEC");
                attr.SetStringValue("RBCS_PRF_P_SEC_TYPE", sec, -1);
                m_dbEditor.Accept();
            }
            catch (Exception)
            {
            }
            CloseEditor();
        }

        public void Erase(int id)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                // CloseEditor runs on both paths, so the editor is released even when SetId or
                // Erase throws.
                m_dbEditor.SetId(id);
                m_dbEditor.Erase();
                CloseEditor();
            }
            catch (Exception)
            {
                CloseEditor();
            }
        }

        public bool Load(ref SynSOLRADEXSteelProfile profile, int id, bool mdlProfile)
        {
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_PROFILE, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();

                attr = data.GetAttribute("RBCS_PRF_A_GEN");
                // The number of stored path points decides whether the profile is read at all; the
                // bulge at index 0 marks a bent profile.
                long pn = attr.GetParamNum("RBCS_PRF_P_POINT");
                double blg = attr.GetDoubleValue("RBCS_PRF_P_BULGE", 0);

                // Only two-point profiles are read; for any other count nothing in profile
                // changes, yet Load still returns true.
                if (pn == 2)
                {
                    attr = data.GetAttribute("RBCS_PRF_A_SEC");
                    profile.m_section = attr.GetStringValue("RBCS_PRF_P_SEC_TYPE", -1);
                    profile.m_scale = attr.GetDoubleValue("RBCS_PRF_P_SEC_SCALE", -1);
                    attr = data.GetAttribute("RBCS_A_FAM");
                    profile.m_family = attr.GetStringValue("RBCS_P_FAM_NAME", -1);
                    
                    attr = data.GetAttribute("RBCS_PART_A_GENERAL");
                    profile.m_material = attr.GetStringValue("RBCS_P_MAT_NAME", -1);
                    

                    attr = data.GetAttribute("RBCS_PRF_A_DEFINE");
                    profile.m_length = attr.GetDoubleValue("RBCS_PRF_P_LENGTH", -1);
                    // The define attribute's material replaces the one just read from the general
                    // attribute.
                    profile.m_material = attr.GetStringValue("RBCS_P_MAT_NAME", -1);

                    object origO = attr.GetPoint3dValue("RBCS_REP_DEFINE_P_ORIGIN", -1);
                    // Point values come back as object and are cast to double[]; any other type
                    // throws and makes Load return false.
                    double[] orig = (double[])origO;
                    object normO = attr.GetPoint3dValue("RBCS_REP_DEFINE_P_NORMAL", -1);
                    double[] norm = (double[])normO;
                    object dirO = attr.GetPoint3dValue("RBCS_REP_DEFINE_P_DIRECTION", -1);
                    double[] dir = (double[])dirO;
                    profile.m_orgin.X = orig[0];
                    profile.m_orgin.Y = orig[1];
                    profile.m_orgin.Z = orig[2];
                    profile.m_normal.X = norm[0];
                    profile.m_normal.Y = norm[1];
                    profile.m_normal.Z = norm[2];
                    profile.m_direction.X = dir[0];
                    profile.m_direction.Y = dir[1];
                    profile.m_direction.Z = dir[2];

                    profile.m_offsetY = attr.GetDoubleValue("RBCS_PRF_P_DX", -1);
                    profile.m_offsetZ = attr.GetDoubleValue("RBCS_PRF_P_DY", -1);
                    profile.m_rotate = attr.GetDoubleValue("RBCS_PRF_P_ROTATE", -1);

                    // Raw values are multiplied by the section scale read above; for example, 0.1
                    // with scale 2.0 gives 0.2.
                    profile.m_Vpy = attr.GetDoubleValue("RBCS_PRF_P_VPY", -1) * profile.m_scale;
                    profile.m_Vpz = attr.GetDoubleValue("RBCS_PRF_P_VPZ", -1) * profile.m_scale;
                    profile.m_Vy = attr.GetDoubleValue("RBCS_PRF_P_VY", -1) * profile.m_scale;
                    profile.m_Vz = attr.GetDoubleValue("RBCS_PRF_P_VZ", -1) * profile.m_scale;

 
                    // A nonzero bulge marks the profile as bent, so a later Create takes the bend
                    // path.
                    if (blg != 0)
                    {
                        profile.m_bend = true;
                        profile.m_bulge = blg;

                        // The end point is read from the general attribute again at point index 1,
                        // because attr now refers to the define attribute.
                        object endO = data.GetAttribute("RBCS_PRF_A_GEN").GetPoint3dValue("RBCS_PRF_P_POINT", 1);
                        double[] end = (double[])endO;
                        profile.m_end.X = end[0];
                        profile.m_end.Y = end[1];
                        profile.m_end.Z = end[2];

                        object bnO = attr.GetPoint3dValue("RBCS_PRF_P_NORMAL", -1);
                        double[] bn = (double[])bnO;
                        profile.m_bendNormal.X = bn[0];
                        profile.m_bendNormal.Y = bn[1];
                        profile.m_bendNormal.Z = bn[2];
                    }

                    // With mdlProfile set, the stored id is the one steelTools.getDOId returns for
                    // id; otherwise it is the loaded id itself.
                    if (mdlProfile)
                        profile.id = steelTools.getDOId(id);
                    else
                        profile.id = id;
                }
                CloseEditor();
                return true;
            }
            catch (Exception)
            {
                // Fields assigned before the exception stay in profile.
                CloseEditor();
                return false;
            }
        }
    }
}

/*
 * Keeps the steel-side records used when syncing a model. SynSOLRADEXSteelGroupCreator uses the
 * COM edit service from the CAD proxy. It writes a group's name and member ids into a new steel
 * session object, or reads them back for a given id. SynSOLRADEXSteelMaterial pairs a REX material
 * family type with a SOLRADEX material name and database name, and SynSOLRADEXSteelMaterials keeps
 * a de-duplicated list of these pairs. The list is filled with Add, then names are set by index
 * with SetSolradexName and SetSolradexNameDB. After that, GetSOLRADEXName and GetSOLRADEXNameDB
 * translate materials, falling back to the default name or an empty string.
 */
using System;
using System.Collections.Generic;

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
    public class SynSOLRADEXSteelGroupCreator
    {
        RBCTCOMSERVERLib.IRbctRcad m_rcad;
        RBCTCOMSERVERLib.IRbctDbEditService m_dbEditService;
        /// <summary>
        /// Editor for the call in progress; each method closes it, releases it and sets it to null
        /// before returning, so no editor survives past one call.
        /// </summary>
        RBCTCOMSERVERLib.IRbCSDbEditor m_dbEditor;
        /// <summary>
        /// attr and data are overwritten by every call, and nothing later reads them across calls.
        /// </summary>
        RBCTCOMSERVERLib.IRbCSAttribute attr;
        RBCTCOMSERVERLib.IRbCSData data;

        public SynSOLRADEXSteelGroupCreator(ref Autodesk.REX.Common.CadObjProxy A_Cad)
        {
            m_rcad = (RBCTCOMSERVERLib.IRbctRcad)A_Cad.GetComRcad();
            // The edit service is fetched once here; every editor in both methods is created from
            // it.
            m_dbEditService = m_rcad.GetDbEditService();
        }
        public bool CreateGroup(ref SynSOLRADEXSteelGroup group)
        {
            try
            {
                // Creates a new basic-session object, fetches its general group attribute and
                // writes the name and members into it.
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_BASIC_SESSION, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                m_dbEditor.Create();
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_GROUP_A_GEN");

                attr.SetStringValue("RBCS_GROUP_P_NAME", group.m_name, -1);
                // The name is written with index -1, while each member gets its own index i from 0
                // to count-1 of the member parameter.
                for (int i = 0; i < group.count; i++)
                    attr.SetObjectIdValue("RBCS_GROUP_P_MEMBER", (int)group.membersArr[i], i);
            }
            catch (Exception)
            {
            }
            // Runs after success or after a swallowed exception; the null check covers a failure
            // inside CreateSteelEditor, since the previous call left the field null.
            if (m_dbEditor != null)
            {
                m_dbEditor.Close();
                Marshal.ReleaseComObject(m_dbEditor);
                m_dbEditor = null;
            }
            // The result is true whether or not the writes above succeeded.
            return true;
        }
        public bool Load(ref SynSOLRADEXSteelGroup group, int id)
        {
            bool loaded = true;
            try
            {
                m_dbEditor = m_dbEditService.CreateSteelEditor(RBCTCOMSERVERLib.eRbCSObjectType.rbCST_BASIC_SESSION, RBCTCOMSERVERLib.eRbCSEditorType.CreateENV);
                // SetId binds the editor to an existing object instead of creating one.
                m_dbEditor.SetId(id);
                data = m_dbEditor.GetData();
                attr = data.GetAttribute("RBCS_GROUP_A_GEN");

                group.m_name = attr.GetStringValue("RBCS_GROUP_P_NAME", -1);

                // The stored member count sets how many indexed member ids are read; they are
                // added to group.membersArr, which is not cleared first.
                int objCount = (int)attr.GetLongValue("RBCS_GROUP_P_MEMBERCOUNT", -1);
                for (int i = 0; i < objCount; i++)
                {
                    group.membersArr.Add(attr.GetObjectIdValue("RBCS_GROUP_P_MEMBER", i));
                }

            }
            catch (Exception)
            {
                // Any exception makes the result false; values read before it stay in group.
                loaded = false;
            }
            if (m_dbEditor != null)
            {
                m_dbEditor.Close();
                Marshal.ReleaseComObject(m_dbEditor);
                m_dbEditor = null;
            }
            return loaded;
        }
    }

    /// <summary>
    /// One entry of the material mapping, built either from a REX material or from a SOLRADEX name
    /// alone; in the second case REXMaterial stays null.
    /// </summary>
    public class SynSOLRADEXSteelMaterial
    {
        public REX.ContentGenerator.Families.REXFamilyType_Material REXMaterial;

        public string SOLRADEXMaterial;
        public string SOLRADEXMaterialDB;
        public bool IsUsedInSOLRADEX;

        // Constructors
        public SynSOLRADEXSteelMaterial(REX.ContentGenerator.Families.REXFamilyType_Material material)
        {
            REXMaterial = material;
            IsUsedInSOLRADEX = false;
        }
        public SynSOLRADEXSteelMaterial(string solradex_material)
        {
            SOLRADEXMaterial = solradex_material;
            IsUsedInSOLRADEX = false;
        }

        // Methods
        public bool CompareREXMaterials(REX.ContentGenerator.Families.REXFamilyType_Material ma)
        {
            bool Result = false;
            try
            {
                // Two materials match when their description names are equal; if either side is
                // null the exception is swallowed and the result is false, so string-only entries
                // never match.
                if (REXMaterial.Parameters.Description.NAME == ma.Parameters.Description.NAME)
                    Result = true;
            }
            catch (Exception)
            {
            }
            return Result;
        }
    }

    /// <summary>
    /// Ordered list of material mappings plus a default SOLRADEX name, returned when a REX material
    /// has no match.
    /// </summary>
    public class SynSOLRADEXSteelMaterials
    {
        // ----------------------------------------  CLASS CONSTRUCTORS  -------------------------------------------------
        public SynSOLRADEXSteelMaterials(string A_DefaultSOLRADEXMaterialName)
        {
            m_defaultSOLRADEXName = A_DefaultSOLRADEXMaterialName;
        }

        // ----------------------------------------  CLASS FUNCTIONS  ----------------------------------------------------

        public bool Add(REX.ContentGenerator.Families.REXFamilyType_Material mat)
        {
            try
            {
                if (mat == null)
                    return false;
                // add new material
                SynSOLRADEXSteelMaterial newMaterial = new SynSOLRADEXSteelMaterial(mat);
                // A duplicate by description name is skipped but still reports true; only null
                // input or an exception gives false.
                if (!CheckMaterialInList(newMaterial))
                {
                    m_SOLRADEXMaterialsList.Add(newMaterial);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        public bool Add(string ASDmat)
        {
            try
            {
                if (ASDmat == null)
                    return false;
                if (ASDmat == "")
                    return false;
                // add new material
                SynSOLRADEXSteelMaterial newMaterial = new SynSOLRADEXSteelMaterial(ASDmat);
                // String entries are de-duplicated by exact, case-sensitive SOLRADEXMaterial text,
                // so "S235" and "s235" are both added.
                if (!CheckMaterialInList(ASDmat))
                {
                    m_SOLRADEXMaterialsList.Add(newMaterial);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        public void Clear()
        {
            m_SOLRADEXMaterialsList.Clear();
        }

        private bool CheckMaterialInList(SynSOLRADEXSteelMaterial aMaterial)
        {
            try
            {
                for (int i = 0; i < m_SOLRADEXMaterialsList.Count; i++)
                {
                    // Compares against each stored REXMaterial; entries added from a string have
                    // none, so they never count as duplicates here.
                    if (aMaterial.CompareREXMaterials(m_SOLRADEXMaterialsList[i].REXMaterial))
                        return true;
                }
            }
            catch (Exception)
            {
            }

            return false;
        }
        private bool CheckMaterialInList(string aMaterial)
        {
            try
            {
                for (int i = 0; i < m_SOLRADEXMaterialsList.Count; i++)
                {
                    if (m_SOLRADEXMaterialsList[i].SOLRADEXMaterial == aMaterial)
                        return true;
                }
            }
            catch (Exception)
            {
            }

            return false;
        }

        public int Count
        {
            get { return m_SOLRADEXMaterialsList.Count; }
        }

        /// <summary>
        /// idx follows insertion order; an out-of-range idx throws from the list indexer and is not
        /// caught.
        /// </summary>
        public void SetSolradexName(int idx, string mat)
        {
            m_SOLRADEXMaterialsList[idx].SOLRADEXMaterial = mat;
        }

        public void SetSolradexNameDB(int idx, string matdb)
        {
            m_SOLRADEXMaterialsList[idx].SOLRADEXMaterialDB = matdb;
        }

        public SynSOLRADEXSteelMaterial GetMaterial(int idx)
        {
            return m_SOLRADEXMaterialsList[idx];
        }

        /// <summary>
        /// Gets matching SOLRADEXMaterial for given family instance material
        /// </summary>
        /// <param name="mat"></param>
        /// <returns></returns>
        public string GetSOLRADEXName(REX.ContentGenerator.Families.REXFamilyType_Material mat)
        {
            try
            {
                if (mat == null)
                    return m_defaultSOLRADEXName;
                REX.ContentGenerator.Families.REXFamilyType_Material iMat = mat;
                // The first match in insertion order wins, and its SOLRADEXMaterial is returned
                // even if it was never set and is still null.
                for (int i = 0; i < m_SOLRADEXMaterialsList.Count; i++)
                {
                    if (m_SOLRADEXMaterialsList[i].CompareREXMaterials(iMat))
                    {
                        return m_SOLRADEXMaterialsList[i].SOLRADEXMaterial;
                    }
                }
            }
            catch (Exception)
            {
            }
            // Reached when nothing matches or a comparison threw.
            return m_defaultSOLRADEXName;
        }
        public string GetSOLRADEXNameDB(string mat)
        {
            try
            {
                if (mat == null)
                    return "";
                if (mat == "")
                    return "";

                // Searches by SOLRADEX name, so it finds only entries whose SOLRADEXMaterial was
                // set by Add(string) or SetSolradexName.
                for (int i = 0; i < m_SOLRADEXMaterialsList.Count; i++)
                {
                    if (m_SOLRADEXMaterialsList[i].SOLRADEXMaterial == mat)
                    {
                        return m_SOLRADEXMaterialsList[i].SOLRADEXMaterialDB;
                    }
                }
            }
            catch (Exception)
            {
            }
            return "";
        }

        // ----------------------------------------  CLASS FIELDS  -------------------------------------------------------
        private List<SynSOLRADEXSteelMaterial> m_SOLRADEXMaterialsList = new List<SynSOLRADEXSteelMaterial>();
        private string m_defaultSOLRADEXName = "";
    }
}

/*
 * Wraps the SOLRADEX steel COM services used during synchronization. The constructor fetches the
 * measurement setting, material dictionary, profile storage, family manager and data paths once,
 * and the other methods reuse them. CalcAlfa derives an angle for a profile from its origin, end
 * point and normal. CreateSection and CreateMaterial look up a REX family type in the REX
 * database, register it in SOLRADEX storage when needed, and return the name SOLRADEX stores.
 * ReadFamiliesFromProject fills the family-name cache that CreateFamily picks from, so it must run
 * first.
 */
using System;
using System.Collections.Generic;

using REX.Common.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;

using Autodesk.REX.Common;

using RBCTCOMSERVERLib;

using Point3d = SOLRADEX.GardeTro.RBCSGeometry.Point3d;
using Vector3d = SOLRADEX.GardeTro.RBCSGeometry.Vector3d;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelUtils : Autodesk.REX.Common.REXAsyncCommandClient
    {
        private RBCTCOMSERVERLib.IRbctAutoCAD mAcad;
        private RBCTCOMSERVERLib.IRbctRcad mRcad;
        private RBCTCOMSERVERLib.IRbCSMaterialDictionary mMaterialDictionary;
        private RBCTCOMSERVERLib.IRbCSProfileCSStorage mProfileCSStorage;
        private RBCTCOMSERVERLib.IRbCTFamilyManager mFamilyManager;
        private List<string> mSteelFamiliesInCatalog = new List<string>();
        private SynSOLRADEXSteelUnitConverter mUnitConv;
        public string mPathProf = "";
        public string mPathMate = "";
        private REX.ContentGenerator.Converters.REXFamilyConverter mRFC;
        internal bool mCancel;

        public SynSOLRADEXSteelUtils(ref CadObjProxy A_Cad, ref REXFamilyConverter rfc)
        {
            mCancel = false;
            mAcad = (IRbctAutoCAD)A_Cad.GetComAutoCAD();
            mRcad = (IRbctRcad)A_Cad.GetComRcad();
            // A MEASUREMENT value of exactly 1 selects metric scaling in the unit converter; any
            // other value selects the 0.0254 factor.
            short units = (short)mAcad.ActiveDocument.GetVariable("MEASUREMENT");
            bool bMetric;
            if (units == 1) bMetric = true;
            else bMetric = false;
            
            mMaterialDictionary = (IRbCSMaterialDictionary)mRcad.GetSteelMaterialDictionary();
            mProfileCSStorage = mRcad.GetSteelProfileCSStorage();
            mFamilyManager = mRcad.GetSteelFamilyManager();
            mUnitConv = new SynSOLRADEXSteelUnitConverter(bMetric);
            mRFC = rfc;
            IRbctAppSet aps = mRcad.GetAppSet(ERbctAppplication.eRbctCOMSTEELRad);

            // Index 0 of PATHDATA becomes the search path for CreateSection, and index 1 the
            // search path for CreateMaterial.
            mPathProf = (string)aps.GetAppPath("PATHDATA", 0);
            mPathMate = (string)aps.GetAppPath("PATHDATA", 1);
        }

        /// <summary>
        /// Returns a radian angle, with a separate reference direction for profiles flagged
        /// vertical. Any exception, here or inside the helpers, gives 0.
        /// </summary>
        public double CalcAlfa(SynSOLRADEXSteelProfile solradexProf)
        {
            try
            {
                if (solradexProf.IsVertical) return (CalcAlfaVertical(solradexProf));
                else return (CalcAlfaGeneral(solradexProf));
            }
            catch (Exception e)
            { }
            return 0;
        }
        private double CalcAlfaVertical(SynSOLRADEXSteelProfile solradexProf)
        {
            try
            {
                Point3d pntOrgin = new Point3d(solradexProf.m_orgin);
                Point3d pntEnd = new Point3d(solradexProf.endPoint);
                Vector3d profAxis = new Vector3d(pntOrgin, pntEnd);
                Vector3d vecYAxis = new Vector3d(0.0, 1.0, 0.0);

                Vector3d vecZAxis = solradexProf.m_normal;
                double alpha;
                // Global Y is the reference here. When normal × Y does not point along the profile
                // axis (angle above 0.01), alpha is measured the other way round: 0.5 becomes 2π −
                // 0.5 ≈ 5.783. Angles up to 1e-5 snap to 0.
                alpha = vecZAxis.AngleBy(vecYAxis);
                
                if (alpha > 1e-5)
                {
                    Vector3d vecProd = vecZAxis.ProdVector(vecYAxis);
                    if (vecProd.AngleBy(profAxis) > 0.01)
                        alpha = mUnitConv.deg2rad(360.0) - alpha;
                }
                else alpha = 0.0;

                return alpha;
            }
            catch (Exception e)
            { }
            return 0;
        }
        private double CalcAlfaGeneral(SynSOLRADEXSteelProfile solradexProf)
        {
            try
            {
                Point3d pntOrgin = new Point3d(solradexProf.m_orgin);
                Point3d pntEnd = new Point3d(solradexProf.endPoint);

                Vector3d profAxisX = new Vector3d(pntOrgin, pntEnd);
                Vector3d profAxisZ = new Vector3d(0.0, 0.0, 1.0);

                // Builds a frame around the axis. Y is global Z × axis, and axis × Y gives LZ,
                // which lies in the vertical plane through the axis and is inverted when its Z is
                // negative. An axis parallel to global Z makes this cross product zero;
                // CalcAlfaVertical uses fixed global Y instead.
                Vector3d profAxisY = profAxisZ.ProdVector(profAxisX);
                Vector3d profAxisLZ = profAxisX.ProdVector(profAxisY);
                if (profAxisLZ.Z < 0.0) profAxisLZ.Invert();
                Vector3d columnAxisZ = solradexProf.m_normal;

                double alpha;
                // Uses the same side test as the vertical case, but against the profile axis: a
                // normal × LZ product that is not aligned with it turns alpha into 2π − alpha.
                alpha = columnAxisZ.AngleBy(profAxisLZ);
                if (alpha > 1e-5)
                {
                    Vector3d vecProd = columnAxisZ.ProdVector(profAxisLZ);
                    if (vecProd.AngleBy(profAxisX) > 0.01)
                        alpha = mUnitConv.deg2rad(360.0) - alpha;
                }
                else alpha = 0.0;
                return alpha;
            }
            catch (Exception e) { }
            return 0;
        }

        public string CreateSection(REXFamilyType_Section ft)
        {
            try
            {
                if (ft.CategoryType != ECategoryType.eCS_PROFILE) return "";
                // MultiSearch is set on the converter's shared settings and stays false
                // afterwards. Only the first database match is used.
                mRFC.Settings.MultiSearch = false;
                List<REXDBDescription> list = mRFC.GetDBList(ft, mPathProf, REX.ContentGenerator.Families.ECategoryType.eCS_PROFILE);
                if (list.Count == 0) return "";
                REXSectionDBDescription sbd = list[0] as REXSectionDBDescription;
                string nam = sbd.Description.NAME;
                double dim1 = sbd.DIM1;
                double dim2 = sbd.DIM2;
                double dim3 = sbd.DIM3;
                // Zero DIM2 or DIM3 values are left out, and commas become dots for cultures that
                // print decimal commas. DIM1 = 100, DIM2 = 50, DIM3 = 0 gives "100x50". dims2
                // always lists all three values after the name, ending in "100x50x0".
                string dims = dim1.ToString();
                if (dim2 != 0.0) dims += "x" + dim2.ToString();
                if (dim3 != 0.0) dims += "x" + dim3.ToString();
                dims = dims.Replace(',', '.');
                string dims2 = sbd.Description.NAME + " " + sbd.DIM1.ToString() + "x" + sbd.DIM2.ToString() + "x" + sbd.DIM3.ToString();
                dims2 = dims2.Replace(',', '.');
                string dbName = sbd.DBName;
                
                // A DB name shorter than three characters makes Remove throw, and the catch then
                // returns an empty string.
                dbName = dbName.Remove(dbName.Length - 3);   // correct profile DBname for register
                string nameCZ = sbd.Description.NAME1;
                if (dbName == "" || nam == "" || nameCZ == "") return "";
                // AddSection returning 0 counts as failure. Storage is then scanned for the first
                // name equal to NAME1, to the full three-dimension form, or to the name with the
                // trimmed dimensions. No hit gives an empty string.
                int idx = mProfileCSStorage.AddSection(ref dbName, ref nam, ref dims);
                if (idx == 0) return "";
                
                int cnt = mProfileCSStorage.GetCount();
                for (int j = 0; j < cnt; j++)
                {
                    string mSecName = mProfileCSStorage.GetSection(j);
                    if ((mSecName == nameCZ) || (mSecName == dims2) || (mSecName == nam + " " + dims))
                        return mSecName;
                }
            }
            catch (Exception e) { }
            return "";
        }
        public string CreateMaterial(REXFamilyType_Material m)
        {
            try
            {
                string nam = "";
                string mPath = mPathMate;
                string dbName = "";
                if (m.CategoryType == REX.ContentGenerator.Families.ECategoryType.eCS_MATERIAL)
                {
                    mRFC.Settings.MultiSearch = false;
                    List<REXDBDescription> list = mRFC.GetDBList(m, mPath, REX.ContentGenerator.Families.ECategoryType.eCS_MATERIAL);
                    // The loop breaks after its first pass, so only the first database entry is
                    // read. The first four characters of its DB name are dropped, and a shorter
                    // name throws, which leads to the default material.
                    for (int i = 0; i < list.Count; i++)
                    {
                        REXMaterialDBDescription mdbd = list[i] as REXMaterialDBDescription;
                        nam = mdbd.Description.NAME;
                        dbName = mdbd.DBName;
                        dbName = dbName.Substring(4);
                        break;
                    }
                }
                // A missing name or DB name, including a non-material category, falls back to the
                // dictionary's default profile material.
                if (dbName.Length == 0 || nam.Length == 0) return (mMaterialDictionary.GetDefaultMaterial(RBCTCOMSERVERLib.eRbCSObjectType.eRbCS_PROFILE_CS));
                int cnt = mMaterialDictionary.GetCount();
                // An existing entry with the same name is returned without adding anything.
                // Otherwise the material is added and the dictionary rescanned, and if the name is
                // still absent the default material is returned.
                for (int j = 0; j < cnt; j++)
                {
                    string mStr = mMaterialDictionary.GetMaterial(j);
                    if (mStr == nam) return nam;
                }
                mMaterialDictionary.AddMaterial(ref dbName, ref nam);
                cnt = mMaterialDictionary.GetCount();
                for (int j = 0; j < cnt; j++)
                {
                    string mStr = mMaterialDictionary.GetMaterial(j);
                    if (mStr == nam) return mStr;
                }
            }
            catch (Exception e) { }
            // This fallback sits outside the try, so an exception thrown by GetDefaultMaterial
            // reaches the caller.
            return (mMaterialDictionary.GetDefaultMaterial(RBCTCOMSERVERLib.eRbCSObjectType.eRbCS_PROFILE_CS));
        }
        public bool ReadFamiliesFromProject()
        {
            // The cache is cleared before the try, so an exception mid-way leaves a partial list
            // and the method still returns true. False comes only from a missing Profile category.
            mSteelFamiliesInCatalog.Clear();
            try
            {
                int profilekind = mFamilyManager.GetCategoryByName("Profile");
                if (profilekind < 0) return false;
                int nFam = mFamilyManager.GetFamilyCount(profilekind);
                for (int i = 0; i < nFam; i++)
                {
                    int id = mFamilyManager.GetFamilyByIndex(profilekind, i);
                    // An ID of -1 ends the scan early, and the remaining indices are not read.
                    if (id == -1)
                    {
                        break;
                    }
                    string famName = mFamilyManager.GetFamilyName(id);
                    mSteelFamiliesInCatalog.Add(famName);
                }
            }
            catch (Exception ex)
            { }
            return true;
        }
        /// <summary>
        /// Picks the first cached family whose name is in a fixed set for the requested structural
        /// type. With no match it returns the first cached family, and it returns an empty string
        /// only when the cache is empty.
        /// </summary>
        public string CreateFamily(EStructuralType stype)
        {
            string res = "";
            try
            {
                for (int i = 0; i < mSteelFamiliesInCatalog.Count; i++)
                {
                    string sfam = mSteelFamiliesInCatalog[i];

                    if (stype == EStructuralType.eBeamStructuralType)
                    {
                        if (sfam == "Beam" || sfam == "Belka" || sfam == "Poutre" || sfam == "Trave" || sfam == "Балкa")
                        {
                            res = sfam;
                            break;
                        }
                    }
                    if (stype == EStructuralType.eColumnStructuralType)
                    {
                        if (sfam == "Column" || sfam == "Słup" || sfam == "Poteau" || sfam == "Colonna" || sfam == "Колоннa")
                        {
                            res = sfam;
                            break;
                        }
                    }
                    if (stype == EStructuralType.eOther)
                    {
                        if (sfam == "Profile" || sfam == "Profil" || sfam == "Profil" || sfam == "Profilo" || sfam == "Профиль")
                        {
                            res = sfam;
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            { }
            if (res == "")
            {
                if (mSteelFamiliesInCatalog.Count > 0)
                    res = mSteelFamiliesInCatalog[0];
            }
            return res;
        }
    }
}

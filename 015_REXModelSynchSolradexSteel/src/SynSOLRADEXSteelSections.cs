/*
 * Keeps an ordered list of section mappings, each pairing a REX database section with a SOLRADEX
 * section name, a database name and column and beam family types. An entry is added either from a
 * profile-category REX section, deduplicated with CompareTo, or from a SOLRADEX name string,
 * deduplicated by exact name. The index-based setters then fill the rest of an entry. Lookups scan
 * front to back and return the first match, or an empty string or null when nothing matches. Add
 * and the lookups catch exceptions rather than throw.
 */
using System;
using System.Collections.Generic;

using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;

using RBCTCOMSERVERLib;
using Autodesk.REX.Common;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelSections
    {
        /// <summary>
        /// Order matters: the index-based setters and GetSection address entries by position, and
        /// every lookup returns the first matching entry.
        /// </summary>
        private List<SynSOLRADEXSteelSection> mSectionList = new List<SynSOLRADEXSteelSection>();

        public SynSOLRADEXSteelSections()
        {
        }

        /// <summary>
        /// Returns true both when the section is appended and when an equal one is already listed,
        /// so true means "known" rather than "added". Null, a non-profile category or any exception
        /// gives false.
        /// </summary>
        public bool Add(REXFamilyType_Section sec)
        {
            try
            {
                if (sec == null) return false;
                if (sec.CategoryType == ECategoryType.eCS_PROFILE)
                {
                    SynSOLRADEXSteelSection synSection = new SynSOLRADEXSteelSection(sec as REXFamilyType_DBSection);
                    if (!ContainsSection((REXFamilyType_DBSection)sec))
                    {
                        mSectionList.Add(synSection);
                    }
                    return true;
                }
                else
                    return false;
            }
            catch (Exception ex) { return false; }
        }
        /// <summary>
        /// Name-based counterpart: null or empty names give false, and an already listed name
        /// returns true without adding a second entry. Matching is exact and case-sensitive.
        /// </summary>
        public bool Add(string ASDsec)
        {
            try
            {
                if (ASDsec == null) return false;
                if (ASDsec == "") return false;
                SynSOLRADEXSteelSection synSection = new SynSOLRADEXSteelSection(ASDsec);
                if (!ContainsSection(ASDsec))
                {
                    mSectionList.Add(synSection);
                }
                return true;
            }
            catch (Exception ex) { return false; }
        }
        public void Clear()
        {
            mSectionList.Clear();
        }

        private bool ContainsSection(REXFamilyType_DBSection sec)
        {
            try
            {
                for (int i = 0; i < mSectionList.Count; i++)
                {
                    if (sec.CompareTo(mSectionList[i].REXSectionDB) == 0) return true;
                }
            }
            catch (Exception ex) { }
            return false;
        }
        private bool ContainsSection(string sec)
        {
            try
            {
                for (int i = 0; i < mSectionList.Count; i++)
                {
                    if (mSectionList[i].SOLRADEXSection == sec) return true;
                }
            }
            catch (Exception ex) { }
            return false;
        }
        public int Count { get { return mSectionList.Count; } }

        /// <summary>
        /// These setters index the list directly and have no try block, so an index outside
        /// 0..Count-1 throws ArgumentOutOfRangeException.
        /// </summary>
        public void SetSolradexName(int idx, string sec) { mSectionList[idx].SOLRADEXSection = sec; }
        public void SetSolradexNameDB(int idx, string secdb) { mSectionList[idx].SOLRADEXSectionDB = secdb; }

        public void SetREXFamilyTypes(int idx, REXFamilyType_Section ftcol, REXFamilyType_Section ftbeam)
        {
            mSectionList[idx].REXFaimlyTypeColumn = ftcol;
            mSectionList[idx].REXFaimlyTypeBeam = ftbeam;
        }

        public SynSOLRADEXSteelSection GetSection(int idx)
        {
            return mSectionList[idx];
        }

        /// <summary>
        /// Entries without a REXSectionDB are skipped. An empty result means not found, and
        /// SynSOLRADEXSteelUpdate.UpdateElementSection takes it as the cue to use the instance's
        /// profile name instead.
        /// </summary>
        public string GetSOLRADEXName(REXFamilyType_Section sec)
        {
            try
            {
                if (sec == null) return "";
                if (sec.CategoryType == ECategoryType.eCS_PROFILE)
                {
                    REXFamilyType_DBSection secDB = sec as REXFamilyType_DBSection;
                    for (int i = 0; i < mSectionList.Count; i++)
                    {
                        if (mSectionList[i].REXSectionDB != null && mSectionList[i].REXSectionDB.CompareTo(secDB) == 0)
                        {
                            return mSectionList[i].SOLRADEXSection;
                        }
                    }
                }
            }
            catch (Exception ex)
            { }
            return "";
        }
        /// <summary>
        /// Returns the database name stored for the first entry whose SOLRADEX name matches exactly
        /// (case-sensitive).
        /// </summary>
        public string GetSOLRADEXNameDB(string sec)
        {
            try
            {
                if (sec == null) return "";
                if (sec == "") return "";

                for (int i = 0; i < mSectionList.Count; i++)
                {
                    if (mSectionList[i].SOLRADEXSection == sec)
                    {
                        return mSectionList[i].SOLRADEXSectionDB;
                    }
                }
            }
            catch (Exception ex)
            { }
            return "";
        }
        /// <summary>
        /// Matches by exact SOLRADEX name and returns the column type when isColumn is true,
        /// otherwise the beam type. A null or empty name, no match or an exception gives null.
        /// </summary>
        public REXFamilyType_Section GetREXFamilyTypeSection(string sec, bool isColumn)
        {
            try
            {
                if (sec == null) return null;
                if (sec == "") return null;

                for (int i = 0; i < mSectionList.Count; i++)
                {
                    if (mSectionList[i].SOLRADEXSection == sec)
                    {
                        if (isColumn) return mSectionList[i].REXFaimlyTypeColumn;
                        return mSectionList[i].REXFaimlyTypeBeam;
                    }
                }
            }
            catch (Exception ex)
            { }
            return null;
        }
    }
}

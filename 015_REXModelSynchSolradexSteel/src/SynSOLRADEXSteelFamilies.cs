/*
 * Keeps an ordered table with one entry per structural type, pairing each type with the family
 * name created for it in the drawing. Add ignores a type that is already present. SetSolradexName
 * and GetFamily work by index, in insertion order, and GetSOLRADEXName looks a name up by type. A
 * type that is not in the table gives an empty string; a type whose name was never set gives null.
 */
using System;
using System.Collections.Generic;
using REX.ModelSynch.Model;

namespace REX.ModelSynch.SolradexSteel
{
     public class SynSOLRADEXSteelFamilies
    {
        List<SynSOLRADEXSteelFamily> famList = new List<SynSOLRADEXSteelFamily>();

        public SynSOLRADEXSteelFamilies()
        {
        }
        public bool Add(EStructuralType structuralType)
        {
            try
            {
                SynSOLRADEXSteelFamily sect = new SynSOLRADEXSteelFamily(structuralType);
                // Duplicates are skipped, but Add still returns true; false only comes from an
                // exception.
                if (!Find4Add(sect))
                {
                    famList.Add(sect);
                }
                return true;
            }
            catch (Exception )
            {
                return false;
            }
        }

        public void Clear()
        {
            famList.Clear();
        }
        /// <summary>
        /// A linear search that compares structural types only.
        /// </summary>
        private bool Find4Add(SynSOLRADEXSteelFamily fam)
        {
            try
            {
                for (int i = 0; i < famList.Count; i++)
                {
                    if (fam.m_structuralType == famList[i].m_structuralType)
                        return true;
                }
            }
            catch (Exception )
            {
            }
            return false;
        }
        public int Count
        {
            get
            {
                return this.famList.Count;
            }
        }
        public void SetSolradexName(int idx, string fam)
        {
            this.famList[idx].SOLRADEXFamily = fam;
        }
        public SynSOLRADEXSteelFamily GetFamily(int idx)
        {
            return this.famList[idx];
        }
        /// <summary>
        /// Returns the first match in insertion order; duplicates cannot occur because Add skips
        /// them.
        /// </summary>
        public string GetSOLRADEXName(EStructuralType st)
        {
            try
            {
                for (int i = 0; i < famList.Count; i++)
                {
                    if (st == famList[i].m_structuralType)
                    {
                        return famList[i].SOLRADEXFamily;
                    }
                }
            }
            catch (Exception )
            {
            }
            return "";
        }
    }

    public class SynSOLRADEXSteelFamily
    {
        public EStructuralType m_structuralType;
        /// <summary>
        /// Stays null until SetSolradexName assigns it.
        /// </summary>
        public string SOLRADEXFamily;

        public SynSOLRADEXSteelFamily(EStructuralType st)
        {
            m_structuralType = st;
        }
    }
}

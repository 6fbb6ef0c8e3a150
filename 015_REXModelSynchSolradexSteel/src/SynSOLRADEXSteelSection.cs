/*
 * Pairs a REX database section with a SOLRADEX section name and database name, as
 * SynSOLRADEXSteelMaterial does for materials. Either side can seed an entry, and IsUsedInSOLRADEX
 * starts false.
 */
using System.Windows.Forms;
using System.Runtime;

using SOLRADEX;
using SOLRADEX.GardeTro;

using AutoCAD;
using REX.ContentGenerator;
using REX.ContentGenerator.PrimitiveParts;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelSection
    {
        public REX.ContentGenerator.Families.REXFamilyType_DBSection REXSectionDB;

        public string SOLRADEXSection;
        public string SOLRADEXSectionDB;
        public bool IsUsedInSOLRADEX;

        /// <summary>
        /// The column and beam section types start as new empty instances, so they can be filled
        /// right after construction without a null check.
        /// </summary>
        public REX.ContentGenerator.Families.REXFamilyType_Section REXFaimlyTypeColumn = new REX.ContentGenerator.Families.REXFamilyType_Section();
        public REX.ContentGenerator.Families.REXFamilyType_Section REXFaimlyTypeBeam = new REX.ContentGenerator.Families.REXFamilyType_Section();

        // Constructors
        public SynSOLRADEXSteelSection(REX.ContentGenerator.Families.REXFamilyType_DBSection db_section)
        {
            REXSectionDB = db_section;
            IsUsedInSOLRADEX = false;
        }
        public SynSOLRADEXSteelSection(string solradex_section)
        {
            SOLRADEXSection = solradex_section;
            IsUsedInSOLRADEX = false;
        }
    }
}

/*
 * Reads a bar's material name from its section label in the Robot model and builds default
 * material family types through the injected family converter. Missing data is reported into the
 * shared RsaErrorStatus. The status object and converter are supplied once at construction and
 * reused by every call, so errors from several lookups accumulate in the same flags. CleanString
 * is a static helper that maps characters pairwise from one table onto another.
 */
using System;
using System.Linq;

namespace MaterialConversion
{
    using RobotOM;
    using REX.ModelSynch.Model;
    using REX.ModelSynch.Rsa.Main;
    using REX.ContentGenerator.Families;
    using REX.ContentGenerator.Converters;

    internal class MaterialResolver
    {
        #region Member variables...

        /// <summary>
        /// Errors from this class are OR-ed into this shared status object; nothing here clears it.
        /// </summary>
        private readonly RsaErrorStatus m_errorStatus;
        private readonly REXFamilyConverter m_familyConverter;

        #endregion Member variables...

        #region Constructors & Destructor...

        public MaterialResolver(RsaErrorStatus A_ES, REXFamilyConverter A_RexFC)
        {
            m_errorStatus = A_ES;
            m_familyConverter = A_RexFC;
        }

        #endregion Constructors & Destructor...

        #region Public interface...

        #region Get object data from RSA by id

        internal string GetMaterialName(IRobotBar bar)
        {
            IRobotBarSectionData sectionData = null;
            // The section data is read only when the bar carries a section label; with no such
            // label the result is null.
            if (bar.HasLabel(IRobotLabelType.I_LT_BAR_SECTION) != 0)
            {
                sectionData = (IRobotBarSectionData)bar.GetLabel(IRobotLabelType.I_LT_BAR_SECTION).Data;
            }

            // Null here means either there was no section label or the label's Data was null. The
            // error flag is raised in the shared status so callers can detect the failure beyond
            // the null return.
            if (sectionData == null)
            {
                m_errorStatus.AddError(RsaErrorStatus.ErrorCodes.UnableToGetRelevantDataFromRsa);
                return null;
            }

            // The name comes from the section data, so a bar with a material label but no section
            // label still yields null.
            string materialName = sectionData.MaterialName;
            string labelName = bar.HasLabel(IRobotLabelType.I_LT_MATERIAL) != 0 ? bar.GetLabel(IRobotLabelType.I_LT_MATERIAL).Name : null;
            return materialName;
        }

        #endregion Get object data from RSA by id

        #region Get object data from model by id

        public REXFamilyType_Material GetDefaultMaterialFamily(string name)
        {
            EMaterial material = EMaterial.Custom;
            // The result is cast explicitly, so a converter returning another family type throws
            // InvalidCastException; a null result passes through as null.
            REXFamilyType_Material family = (REXFamilyType_Material)m_familyConverter.GetFamilyDefault(EElementType.FamilyInstance, material, ECategoryType.Material, name);
            return family;
        }

        #endregion Get object data from model by id

        #region Data generator...

        public string GetTypeName(REXFamilyType_Material family)
        {
            return family.TypeName;
        }

        #endregion Data generator...

        #region Utils functions

        public static string CleanString(string source)
        {
            string result = string.Copy(source);

            string charsToReplace = "";
            string replacementChars = "";
            string extraCharsToReplace = "";
            string extraReplacementChars = "";

            // Concatenating the tables pairs the character at position i of allToReplace with the
            // character at position i of allReplacements.
            string allToReplace = charsToReplace + extraCharsToReplace;
            string allReplacements = replacementChars + extraReplacementChars;
            // Tables of unequal length cannot be paired, so the copy of the source is returned
            // unchanged.
            if (allToReplace.Length != allReplacements.Length)
                return result;

            for (int i = 0; i < allToReplace.Length; i++)
            {
                // Pairs are applied in table order over the whole string, so a character produced
                // by an earlier pair can be replaced again by a later pair.
                result = result.Replace(allToReplace[i], allReplacements[i]);
            }
            return result;
        }

        #endregion Utils functions

        #endregion Public interface...
    }
}

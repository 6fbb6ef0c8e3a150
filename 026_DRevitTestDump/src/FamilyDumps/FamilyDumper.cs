/*
 * Dumps every Family in the document through DumpFilteredElements as a Family_<sanitized name>
 * element, adding family flags and, for curtain panel families, the panel spacing and tile
 * pattern.
 */
using Autodesk.Revit.DB;

namespace FamilyDumps
{
    class FamilyDumper : ElementDumping.ElementDumper
    {
        internal override void Dump()
        {
            DumpFilteredElements (IsFamily, "Family", WriteFamily, GetFamilyKey);
        }

        private void WriteFamilyInfo (Family family)
        {
            // The three curtain panel values are written only for curtain panel families; the
            // flags below are written for every family.
            if (family.IsCurtainPanelFamily)
            {
                XmlOutput.WriteElementString ("CurtainPanelHorizontalSpacing", family.CurtainPanelHorizontalSpacing.ToString());
                XmlOutput.WriteElementString ("CurtainPanelTilePattern", family.CurtainPanelTilePattern.ToString());
                XmlOutput.WriteElementString ("CurtainPanelVerticalSpacing", family.CurtainPanelVerticalSpacing.ToString());
            }
            XmlOutput.WriteElementString ("IsConceptualMassFamily", family.IsConceptualMassFamily.ToString());
            XmlOutput.WriteElementString ("IsCurtainPanelFamily", family.IsCurtainPanelFamily.ToString());
            XmlOutput.WriteElementString ("IsInPlace", family.IsInPlace.ToString());
        }

        private static bool IsFamily (Element element)
        {
            return (element as Family) != null;
        }

        private void WriteFamily (Element element)
        {
            // The cast holds because DumpFilteredElements calls this action only for elements
            // IsFamily accepted.
            WriteFamilyInfo ((Family) element);
        }

        private string GetFamilyKey (Element element)
        {
            return SanitizeName (element.Name);
        }
    }
}

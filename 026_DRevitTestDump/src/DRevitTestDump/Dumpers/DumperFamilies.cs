/*
 * Runs DumpTemplate over every Family in the document, tagging each record Family_<escaped name>.
 * Each record gets the three family flags, and curtain panel families also get their panel
 * spacings and tile pattern before the flags.
 */
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperFamilies : DumperBase
    {
        internal override void Dump()
        {
            // The tag uses only the escaped name, so families whose names differ only in
            // punctuation or spacing end up with the same tag.
            DumpTemplate(delegate (Element element) { return !(element as Family == null); },
                "Family",
                delegate (Element element) { DumpFamilyData((Family)element); },
                delegate (Element element) { return EscapeToTagName(element.Name); });
        }

        private void DumpFamilyData(Family family)
        {
			//curtain
			if (family.IsCurtainPanelFamily)
			{
				// These three curtain panel values are read only for curtain panel families.
				_writer.WriteElementString("CurtainPanelHorizontalSpacing", family.CurtainPanelHorizontalSpacing.ToString());
				_writer.WriteElementString("CurtainPanelTilePattern", family.CurtainPanelTilePattern.ToString());
				_writer.WriteElementString("CurtainPanelVerticalSpacing", family.CurtainPanelVerticalSpacing.ToString());
			}
            _writer.WriteElementString("IsConceptualMassFamily", family.IsConceptualMassFamily.ToString());
			_writer.WriteElementString("IsCurtainPanelFamily", family.IsCurtainPanelFamily.ToString());
			_writer.WriteElementString("IsInPlace", family.IsInPlace.ToString());
        }
    }
}

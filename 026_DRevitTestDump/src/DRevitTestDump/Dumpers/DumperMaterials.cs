/*
 * Runs DumpTemplate over every Material, tagged by escaped name, and adds its colour as "(r, g,
 * b)" and its transparency value.
 */
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperMaterials : DumperBase
    {
        internal override void Dump()
        {
            DumpTemplate(delegate (Element element) { return !(element as Material == null); },
                "Material",
                delegate (Element element) { DumpMaterialData((Material)element); },
                delegate (Element element) { return EscapeToTagName(element.Name); });
        }

        private void DumpMaterialData(Material material)
        {
            DumpColor("Color", material.Color);
            _writer.WriteElementString("Transparency", material.Transparency.ToString());
        }
    }
}

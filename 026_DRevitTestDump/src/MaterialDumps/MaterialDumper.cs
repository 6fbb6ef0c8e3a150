/*
 * Dumps every Material through DumpFilteredElements as Material_<sanitized name>, adding its RGB
 * color and transparency before the remaining parameters.
 */
using Autodesk.Revit.DB;

namespace MaterialDumps
{
    class MaterialDumper : ElementDumping.ElementDumper
    {
        internal override void Dump()
        {
            DumpFilteredElements (IsMaterial, "Material", WriteMaterial, GetMaterialKey);
        }

        private void WriteMaterialInfo (Material material)
        {
            WriteColor ("Color", material.Color);
            XmlOutput.WriteElementString ("Transparency", material.Transparency.ToString());
        }

        private static bool IsMaterial (Element element)
        {
            return (element as Material) != null;
        }

        private void WriteMaterial (Element element)
        {
            // The cast holds because only elements IsMaterial accepted reach this action.
            WriteMaterialInfo ((Material) element);
        }

        private string GetMaterialKey (Element element)
        {
            return SanitizeName (element.Name);
        }
    }
}

/*
 * Runs DumpTemplate over every WallType, tagged by escaped name, and adds the kind and width of
 * each type.
 */
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperWallTypes : DumperBase
    {
        internal override void Dump()
        {
            // The as-cast null check selects wall types only, and the cast in the next delegate
            // relies on that filter.
            DumpTemplate(delegate (Element element) { return !(element as WallType == null); }, 
                "WallType",
                delegate (Element element) { DumpWallTypeData((WallType)element); },
                delegate(Element element) { return EscapeToTagName(element.Name); });
        }

        private void DumpWallTypeData(WallType wallType)
        {
            // returns
            // <Kind>Basic</Kind>
            _writer.WriteElementString("Kind", wallType.Kind.ToString());

            // returns
            // 0.3 (feet)
            _writer.WriteElementString("Width", wallType.Width.ToString());
        }
    }
}

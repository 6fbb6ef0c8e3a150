/*
 * A dumper whose Dump gathers the document's elements through GetElements and writes no XML.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperBarCount : DumperBase
    {
        internal override void Dump()
        {
            List<Element> elements = GetElements();
        }
    }
}

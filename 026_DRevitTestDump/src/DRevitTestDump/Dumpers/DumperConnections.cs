/*
 * Writes a Connection_<suffix> record for every element whose category has the integer id
 * -2009030. Each record holds either only the unstable id parameters or the common element data
 * plus all the other parameters, depending on the query.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace DRevitTestDump.Dumpers
{
    class DumperConnections : DumperBase
    {
        internal override void Dump()
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                // Category is checked for null before Id is read, because elements without a
                // category would otherwise throw here.
                if (element.Category != null
                    && element.Category.Id != null && element.Category.Id.IntegerValue == -2009030)
                {
                    _writer.WriteStartElement("Connection_" + GetElementIdSuffix(element));
                    try
                    {
                        // This is the same mode switch as in DumpTemplate, but with no
                        // type-specific writer in between.
                        if (_dumpQuery.UnstableValues)
                        {
                            DumpUnstableParameters(element);
                        }
                        else
                        {
                            DumpElementData(element);
                            DumpParameters(element);
                        }
                    }
                    finally
                    {
                        _writer.WriteEndElement();
                    }
                }
            }
        }
    }
}

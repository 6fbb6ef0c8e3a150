using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace DRevitTestDump.Dumpers
{
    class DumperFamilyInstances : DumperBase
    {        
        StructuralType _type;

        /// <summary>
        /// Only instances whose StructuralType equals this value are dumped, so use one dumper per
        /// type, for example column or beam.
        /// </summary>
        public DumperFamilyInstances(StructuralType type)
        {
            _type = type;
        }

        internal override void Dump()
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                // some columns mark as structural column, some do not, but they are structural columns
                if (element is FamilyInstance &&
                    (element as FamilyInstance).StructuralType == _type)
                {
                    FamilyInstance fi = element as FamilyInstance;

                    // Suffix order is user number, then name, then Revit id, as in
                    // GetElementIdSuffix.
                    _writer.WriteStartElement("FamilyInstance_" + GetElementIdSuffix(element));
                    try
                    {
						if (_dumpQuery.UnstableValues)
						{
							DumpUnstableParameters(element);
						}
						else
						{
							// Element data, then instance data, then parameters; the dump
							// comparison depends on this order.
							DumpElementData(fi);
							DumpFamilyInstaceData(fi);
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

        private void DumpFamilyInstaceData(FamilyInstance familyInstance)
        {
            // StructuralFamilyInstanceType is not avalible in RevitApi(currently)

            _writer.WriteElementString("StructuralMaterialType", familyInstance.StructuralMaterialType.ToString());

            // Category and Category.Name denote element name, RM_NAME is written from here
            // all others messages are derived, they can be left. Level name is recimanded for
            // permamnet info, because name changes are not probable, Id changes are:
            _writer.WriteElementString("Category.Name", familyInstance.Category.Name);
            
            // IsSlantedColumn is written for every structural type, not only for columns.
            _writer.WriteElementString("IsSlantedColumn", familyInstance.IsSlantedColumn.ToString());
            _writer.WriteElementString("StructuralType", familyInstance.StructuralType.ToString());
            _writer.WriteElementString("StructuralUsage", familyInstance.StructuralUsage.ToString());
            _writer.WriteElementString("Symbol.Name", familyInstance.Symbol.Name);                
            
            // subelements Symbol and its parameters are read separatelly, at same level 
            // as familyInstance parameters
        }
    }
}

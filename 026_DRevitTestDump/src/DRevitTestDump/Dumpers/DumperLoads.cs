/*
 * Writes every structural load from GetElements to the XML dump, each inside its own start/end
 * element pair. In unstable-values mode only the unstable parameters are written. Otherwise it
 * writes the generic element data, the LoadBase fields and the subtype-specific fields, then the
 * parameters.
 */
using System.Collections.Generic;

using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace DRevitTestDump.Dumpers
{
    class DumperLoads: DumperBase
    {
        internal override void Dump()
        {
            List<Autodesk.Revit.DB.Element> elements = this.GetElements();
            foreach (Autodesk.Revit.DB.Element element in elements)
            {
                // Any element that is not a LoadBase is skipped and writes nothing.
                if (element is Autodesk.Revit.DB.Structure.LoadBase)
                {
                    LoadBase load = element as LoadBase;
                    this._writer.WriteStartElement("Level_" + this.GetElementIdSuffix(element)); // <Level_(id_sufiks)>
                    // The try/finally always closes the element opened above, even if a dump call
                    // throws, so the XML nesting stays balanced.
                    try
                    {
                        if (this._dumpQuery.UnstableValues)
                        {
                            // For UnstableParameter tests
                            this.DumpUnstableParameters(element);
                        }
                        else
                        {
                            this.DumpElementData(element);
                            this.DumpLoadBaseData(load);
                            // The three subtype checks are separate ifs rather than else-if. A
                            // load that matches none of them still gets its common data and
                            // parameters.
                            if (load is PointLoad)
                            {
                                this.DumpPointLoadData(load as PointLoad);
                            }
                            if (load is LineLoad)
                            {
                                this.DumpLineLoadData(load as LineLoad);
                            }
                            if (load is AreaLoad)
                            {
                                this.DumpAreaLoadData(load as AreaLoad);
                            }
                            this.DumpParameters(element);
                        }
                    }
                    finally
                    {
                        this._writer.WriteEndElement(); // </Level_(id_sufiks)>
                    }
                }
            }
        }

        void DumpLoadBaseData(LoadBase load)
        {
            // The host is written as its Robot user number rather than its element id.
            this._writer.WriteElementString("HostElement_RobotUserNumber", this.GetElementRobotUserNumber(load.HostElement).ToString());
            this._writer.WriteElementString("LoadCaseName", load.LoadCaseName);
            this._writer.WriteElementString("LoadCategoryName", load.LoadCategoryName);
            this._writer.WriteElementString("LoadNatureName", load.LoadNatureName);
        }

        void DumpAreaLoadData(AreaLoad areaLoad)
        {
            this.DumpPoint("Force1", areaLoad.Force1);
            this.DumpPoint("Force2", areaLoad.Force2);
            this.DumpPoint("Force3", areaLoad.Force3);
            // The loop and reference-point counts are written as plain ToString text.
            this._writer.WriteElementString("NumLoops", areaLoad.NumLoops.ToString());
            this._writer.WriteElementString("NumRefPoints", areaLoad.NumRefPoints.ToString());
        }

        void DumpLineLoadData(LineLoad lineLoad)
        {
            // Children are written in alphabetical order of property name, so StartPoint follows
            // Moment2. Reordering these lines changes the layout of the output.
            this.DumpPoint("EndPoint", lineLoad.EndPoint);
            this.DumpPoint("Force1", lineLoad.Force1);
            this.DumpPoint("Force2", lineLoad.Force2);
            this.DumpPoint("Moment1", lineLoad.Moment1);
            this.DumpPoint("Moment2", lineLoad.Moment2);
            // ProjectedLoad and UniformLoad are written with ToString, in the default .NET text
            // form of their values.
            this._writer.WriteElementString("ProjectedLoad", lineLoad.ProjectedLoad.ToString());
            this.DumpPoint("StartPoint", lineLoad.StartPoint);
            this._writer.WriteElementString("UniformLoad", lineLoad.UniformLoad.ToString());
        }

        void DumpPointLoadData(PointLoad load)
        {
            // Force and Moment go through the same DumpPoint helper as the Point position.
            this.DumpPoint("Force", load.Force);
            this.DumpPoint("Moment", load.Moment);
            this.DumpPoint("Point", load.Point);
        }
    }
}

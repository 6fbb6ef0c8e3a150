/*
 * Writes every Grid element to the XML dump through the base class's DumpTemplate: a filter keeps
 * only grids, a callback writes each grid's curve and type name, and a name callback passes the
 * element name through EscapeToTagName.
 */
using Autodesk.Revit;
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperGrids: DumperBase
    {
        internal override void Dump()
        {
            this.DumpTemplate
                (
                (Autodesk.Revit.DB.Element element) => element as Grid != null
                , "Grid"
                , (Autodesk.Revit.DB.Element element) => this.DumpGridData((Grid)element)
                , (Autodesk.Revit.DB.Element element) => EscapeToTagName(element.Name)
                );
        }

        void DumpGridData(Grid grid)
        {
            this.DumpCurve("Curve", grid.Curve);
            this._writer.WriteElementString("GridType.Name", grid.GridType.Name);
        }
    }
}

/*
 * Supplies the column material element for a column connection. GetSolid contributes no geometry
 * and returns a new, empty compound solid. GetMaterial picks either the fixed name set in the
 * constructor or the column data's own material name.
 */
using REX.Common;
using REX.Common.Revit.Steel.Connections;
using REX.Common.Revit.Geometry;
using REX.Common.Geometry;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using static REX.DSteelConnColumnB.Data;

namespace SteelConnections.Columns
{
    class ColumnMaterialElement : ConnectionBase.ConnectElementBase, IConnectElement
    {
        public FamilyInstance ColumnInstance = null;
        public REXElement SteelElement = null;

        public ColumnMaterialElement(SteelConnections.SteelColumnConnection conn)
            : base(conn)
        {
            this.materialName = "Material - column";
        }

        public REXSolid GetSolid()
        {
            REXCompoundSolid block = new REXCompoundSolid();

            return block;
        }

        public override string GetMaterial(bool useDefault)
        {
            // True gives "Material - column", and false gives
            // connection.ColumnData.Column.materialName.
            return
 (useDefault) ?
               materialName :
               connection.ColumnData.Column.materialName;
        }
    }
}

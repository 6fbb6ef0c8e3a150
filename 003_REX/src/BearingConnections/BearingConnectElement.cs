/*
 * Builds the solid for a bearing block at a column base and exposes the bearing parameters held in
 * connection.ColumnData. GetSolid joins the Notes solid, tagged with its material, and a
 * rectangular bearing plate centred on the column axis in plan and set on top of the Notes plate.
 */
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;
using static REX.DSteelConnColumnB.Data;

namespace BearingConnections
{
    internal class BearingConnectElement : ConnectionBase.ConnectElementBase, IConnectElement
    {
        public BearingConnectElement(SteelConnections.SteelColumnConnection conn) : base(conn)
        {
            this.materialName = "Material - bearing";
        }

        [System.Runtime.CompilerServices.SpecialName]
        public bool HasBearing()
        {
            return this.GetBearing().Exists;
        }

        [System.Runtime.CompilerServices.SpecialName]
        public BearingParams GetBearing()
        {
            return base.connection.ColumnData.Bearing;
        }

        [System.Runtime.CompilerServices.SpecialName]
        public void SetBearing(BearingParams bearing)
        {
            base.connection.ColumnData.Bearing = bearing;
        }

        public double GetBaseLevel()
        {
            // The bearing's underside is the top of the Notes plate: its elevation plus its
            // thickness.
            return base.connection.Notes.GetElevation() + base.connection.Notes.Plate().thick;
        }

        public REXSolid GetSolid()
        {
            REXCompoundSolid rexcompoundSolid = new REXCompoundSolid();
            REXSolid rexsolid = base.connection.Notes.GetSolid();
            // Absent parts are skipped, so the compound may hold two solids, one or none.
            if (rexsolid != null)
            {
                rexsolid.SetMaterial(base.connection.Notes.GetMaterial(true));
                rexcompoundSolid.AddSolid(rexsolid);
            }
            // Offsetting the corner by half the length and half the width centres the plate, e.g.
            // a 0.3 by 0.2 bearing gets its corner at (-0.15, -0.1).
            REXxyz origin = new REXxyz(-0.5 * this.GetBearing().length, -0.5 * this.GetBearing().width, this.GetBaseLevel());
            rexsolid = new RectanglePlate(new REXxyz(1.0, 0.0), new REXxyz(0.0, 1.0), new REXxyz(0.0, 0.0, 1.0), origin, this.GetBearing().length, this.GetBearing().width, this.GetBearing().thick).GetSolid();
            if (rexsolid != null)
            {
                rexsolid.SetMaterial(this.materialName);
                rexcompoundSolid.AddSolid(rexsolid);
            }
            return rexcompoundSolid;
        }

        public override string GetMaterial(bool isRevit)
        {
            // Inside Revit the fixed name from the constructor is used, elsewhere the bearing's
            // own material name.
            if (!isRevit)
            {
                return this.GetBearing().materialName;
            }
            return this.materialName;
        }
    }
}

/*
 * Builds the simple stiffener solid for a column base, choosing the builder from the
 * pinnComplStiffType setting in the connection's column data, and supplies the stiffener material
 * name. The diagonal and LI/RI types use connection.Dimensions.BuildFlangeStiffeners. LRdiag and
 * LRI use connection.Coatings.BuildRadialStiffeners, and any other type yields no solid.
 */
using REX.Common.Geometry;
using static REX.DSteelConnColumnB.Data;
using g = REX.Common.Geometry;

namespace Connections.ColumnBaseStiffeners
{
    sealed class SimpleStiffenerElement : ConnectionBase.ConnectElementBase, REX.Common.Revit.Steel.Connections.IConnectElement
    {
        public SimpleStiffenerElement(SteelConnections.SteelColumnConnection conn)
            : base(conn) { materialName = "Material - stiff simple"; }

        /// <summary>
        /// Uses the anchor elevation plus the lower plate thickness. Unlike the anchor bolt level,
        /// it does not move up to an upper plate.
        /// </summary>
        public double GetBaseLevel() { return connection.Anchors.GetElevation() + connection.Anchors.DownPlate().thick; }

        public StiffParams SimpleStiffParams() { return connection.ColumnData.Stiffeners.simpleStiff; }

        public REXSolid GetSolid()
        {
            REXCompoundSolid compound = new REXCompoundSolid();
            REXSolid stiffener = null;
            switch (connection.ColumnData.BaseStiffTypes.pinnComplStiffType)
            {
                case BaseStiffTypesParams.PinnComplStiffTypes.Ldiag:
                case BaseStiffTypesParams.PinnComplStiffTypes.Rdiag:
                    {
                        stiffener = connection.Dimensions.BuildFlangeStiffeners();
                        break;
                    }
                case BaseStiffTypesParams.PinnComplStiffTypes.LI:
                case BaseStiffTypesParams.PinnComplStiffTypes.RI:
                    {
                        // BuildFlangeStiffeners is called while the shared upper-plate flag is
                        // forced on. The caller's value is saved first and put back afterwards, so
                        // later readers of the flag see the original setting.
                        bool b = connection.Checks.GetIsUpperPlate();
                        connection.Checks.SetIsUpperPlate(true);
                        stiffener = connection.Dimensions.BuildFlangeStiffeners();
                        connection.Checks.SetIsUpperPlate(b);
                        break;
                    }
                case BaseStiffTypesParams.PinnComplStiffTypes.LRdiag:
                case BaseStiffTypesParams.PinnComplStiffTypes.LRI:
                    {
                        // A quarter of pi: 45 degrees.
                        stiffener = connection.Coatings.BuildRadialStiffeners(System.Math.PI / 4.0, 4);
                        break;
                    }
                default:
                    // Unlisted types return null rather than an empty compound.
                    return null;
            }
            // A null result from a builder leaves the compound empty, and the empty compound is
            // still returned.
            if (stiffener != null)
                compound.AddSolid(stiffener);
            return compound;
        }

        /// <summary>
        /// With getDefault false, the material is looked up through connection.Labels. With
        /// getDefault true, the fixed name set in the constructor is returned.
        /// </summary>
        public override string GetMaterial(bool getDefault)
        {
            if (!getDefault)
                return connection.Labels.GetMaterial(getDefault);
            return materialName;
        }

    }
}

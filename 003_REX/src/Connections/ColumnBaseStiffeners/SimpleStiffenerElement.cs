using REX.Common.Geometry;
using REX.DSteelConnColumnB.Data;
using g = REX.Common.Geometry;

namespace Connections.ColumnBaseStiffeners
{
    sealed class SimpleStiffenerElement : ConnectionBase.ConnectElementBase, REX.Common.Revit.Steel.Connections.IConnectElement
    {
        public SimpleStiffenerElement(SteelConnections2.SteelColumnConnection conn)
            : base(conn) { materialName = "Material - stiff simple"; }

        public double GetBaseLevel() { return connection.Anchors.b0Isft2cE() + connection.Anchors.lfCfeNcBE().thick; }

        public StiffParams SimpleStiffParams() { return connection.ColumnData.Stiffeners.simpleStiff; }

        /// <summary>
        /// Builds the stiffener solid for the pinned/complete stiffener type; any type not listed
        /// yields null.
        /// </summary>
        public REXSolid GetSolid()
        {
            REXCompoundSolid compound = new REXCompoundSolid();
            REXSolid stiffener = null;
            switch (connection.ColumnData.BaseStiffTypes.pinnComplStiffType)
            {
                case BaseStiffType.SimpleNoControl:
                case BaseStiffType.SimpleNoControlSwitched:
                    {
                        stiffener = connection.Dimensions.SGQOc1XuQ();
                        break;
                    }
                case BaseStiffType.SimpleControlToBasePlate:
                case BaseStiffType.SimpleControlToBasePlateSwitched:
                    {
                        // The check flag is forced on for this build and then restored, so callers
                        // see the flag unchanged afterwards.
                        bool b = connection.Checks.KD9y9QTeE();
                        connection.Checks.bc(true);
                        stiffener = connection.Dimensions.SGQOc1XuQ();
                        connection.Checks.bc(b);
                        break;
                    }
                case BaseStiffType.SimpleControlToCenter:
                case BaseStiffType.SimpleControlToCenterSwitched:
                    {
                        // 0.7853981633974483 is pi/4 (45 degrees).
                        stiffener = connection.Coatings.lfCfeNcBE(0.7853981633974483, 4);
                        break;
                    }
                default:
                    return null;
            }
            if (stiffener != null)
                compound.AddSolid(stiffener);
            return compound;
        }

        /// <summary>
        /// Returns the fixed stiffener material name only when the default is asked for.
        /// </summary>
        public override string GetMaterial(bool getDefault)
        {
            if (!getDefault)
                return connection.Labels.GetMaterial(getDefault);
            return materialName;
        }

    }
}

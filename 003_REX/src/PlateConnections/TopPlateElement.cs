/*
 * Represents the optional upper plate of a steel column connection. Its parameters and the flag
 * that enables it are read and written directly in the connection's ColumnData. GetSolid builds a
 * rectangular plate centred on the column axis in plan. The plate's base height comes from the
 * anchors' down plate and the active stiffener type. GetSolid returns null when the upper plate is
 * turned off.
 */
using static REX.DSteelConnColumnB.Data;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;

namespace PlateConnections
{
    internal sealed class TopPlateElement : ConnectionBase.ConnectElementBase, IConnectElement
    {
        public TopPlateElement(SteelConnections.SteelColumnConnection conn) : base(conn)
        {
            materialName = "Material - top plate";
        }

        public PlateParams GetUpPlate()
        {
            return connection.ColumnData.Plates.Up;
        }

        public void SetUpPlate(PlateParams value)
        {
            connection.ColumnData.Plates.Up = value;
        }

        public bool GetIsUpperPlate()
        {
            return connection.ColumnData.BaseStiffTypes.isUpperPlate;
        }

        public void SetIsUpperPlate(bool value)
        {
            connection.ColumnData.BaseStiffTypes.isUpperPlate = value;
        }

        public double GetHalfLength()
        {
            return 0.5 * GetUpPlate().length;
        }

        public double GetHalfWidth()
        {
            return 0.5 * GetUpPlate().width;
        }

        /// <summary>
        /// The height is the anchor elevation plus the down-plate thickness, plus the stiffener
        /// height for simple or trapezoid stiffeners. Any other stiffener type adds nothing. For
        /// example, elevation 0, thickness 0.02 and a simple stiffener 0.3 high give 0.32.
        /// </summary>
        public double GetPlateTopHeight()
        {
            double re = connection.Anchors.GetElevation() + connection.Anchors.DownPlate().thick;
            if (BaseStiffTypesParams.StiffTypes.simple == connection.ColumnData.BaseStiffTypes.stiffType)
            {
                re += connection.Ribs.SimpleStiff.height;
            }
            else if (BaseStiffTypesParams.StiffTypes.trapezoid == connection.ColumnData.BaseStiffTypes.stiffType)
            {
                re += connection.Dimensions.GetTrapezoidStiff().height;
            }
            return re;
        }

        public REXSolid GetSolid()
        {
            if (!GetIsUpperPlate())
            {
                return null;
            }
            // The corner sits at minus half the length and minus half the width. A plate 0.4 long
            // and 0.3 wide therefore spans x from -0.2 to 0.2 and y from -0.15 to 0.15.
            REX.Common.Geometry.REXxyz lb = new REXxyz(-GetHalfLength(), -GetHalfWidth(), GetPlateTopHeight());
            REX.Common.Revit.Steel.Connections.RectanglePlate rplate = new RectanglePlate(new REXxyz(1, 0), new REXxyz(0, 1), new REXxyz(0, 0, 1),
                                                                                     lb, GetUpPlate().length, GetUpPlate().width, GetUpPlate().thick);
            return rplate.GetSolid();
        }

        /// <summary>
        /// When reservative is true, this returns the fixed label set in the constructor. Otherwise
        /// it returns the plate's stored material name.
        /// </summary>
        public override string GetMaterial(bool reservative)
        {
            if (reservative)
            {
                return materialName;
            }
            return GetUpPlate().materialName;
        }
    }
}

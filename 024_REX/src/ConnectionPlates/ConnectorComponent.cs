/*
 * Builds the front plate of a stiffened steel connection as a rectangular solid and supplies the
 * offsets used to place it. Size, thickness and material name come from
 * Connection.Data.Plates.Front. The vertical placement comes from the flange builders' anchor
 * positions, adjusted by the plate's posUp and posDown. GetSolid asks GetPlateAxes for the frame,
 * whose origin is GetBoltPosition(true), and then builds a RectanglePlate in global-aligned axes.
 * Thickness-based offsets are non-zero only when the connection is bolted.
 */
using System;
using System.Linq;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;
using static REX.DSteelConnB2CEP.Data.PlatesParams;
using static REX.DSteelConnB2CEP.Data;
using ComponentModels;
using ConnectionContracts;

namespace ConnectionPlates
{
    class ConnectorComponent : RevitSteelConnectionElement
    {
        public ConnectorComponent(StiffenedConnection conn) : base(conn)
        {
        }

        #region Свойства и методы по доступу к данным и вычисляемым свойствам

        public FrontPlate FrontPlate
        {
            get { return Connection.Data.Plates.Front; }
        }

        /// <summary>
        /// Lateral offset from the axis of the frontplate beam on its end.
        /// </summary>
        public double CalcThicknessOffset()
        {
            if (IsBolted)
                return FrontPlate.Params.Dimens.thick * Math.Tan(-Connection.StiffenerBuilder.GetBeamAngle());
            else
                return 0;
        }

        /// <summary>
        /// Offset of the connection plate on the front beam in the vertical direction.
        /// </summary>
        public double GetBoltPosition(bool isBottom)
        {
            double z;
            // The true branch starts from the upper flange anchor and subtracts posUp. The false
            // branch starts from the lower flange anchor and adds posDown.
            if (isBottom)
            {
                z = Connection.UpperFlangeBuilder.GetAnchorX(true);
                z -= FrontPlate.posUp;
            }
            else
            {
                z = Connection.LowerFlangeBuilder.GetAnchorX(true);
                z += FrontPlate.posDown;
            }
            return z;
        }

        /// <summary>
        /// Height of the plate on the front frontplate beam
        /// </summary>
        public double GetBoltSpan()
        {
            // The result is the false-flag position minus the true-flag position; for example 500
            // and 100 give 400.
            return (GetBoltPosition(false) - GetBoltPosition(true));
        }

        public double GetBoltedThickness()
        {
            double offset = 0;

            if (IsBolted)
                offset += FrontPlate.Params.Dimens.thick;

            return offset;
        }

        public bool IsBolted
        {
            get { return Connection.Data.Global.isBolted; }
        }

        /// <summary>
        /// Определяет материал
        /// </summary>
        public override string GetMaterial(bool isAssembleProcessing)
        {
            // Assembly processing takes the connection-level front plate material; otherwise it
            // uses the plate's own material name.
            if (isAssembleProcessing)
            {
                return Connection.FrontPlateMaterial;
            }
            else
            {
                return FrontPlate.Params.Dimens.materialName;
            }
        }

        #endregion

        /// <summary>
        /// Создать солид
        /// </summary>
        public override REXSolid GetSolid()
        {
            REXxyz origin, myXOrt, myYOrt, myZOrt;
            GetPlateAxes(out myXOrt, out myYOrt, out myZOrt, out origin);
            // dimY is passed as the length, followed by dimX and thick.
            double length = FrontPlate.Params.Dimens.dimY;

            RectanglePlate plate = new RectanglePlate(myXOrt, myYOrt, myZOrt,
                origin, length, FrontPlate.Params.Dimens.dimX, FrontPlate.Params.Dimens.thick);
            // Passing true makes the solid carry Connection.FrontPlateMaterial.
            plate.Material = GetMaterial(true);

            return plate.GetSolid();
        }

        /// <summary>
        /// Определить координатную систему плиты
        /// </summary>
        public void GetPlateAxes(out REXxyz myXOrt, out REXxyz myYOrt, out REXxyz myZOrt, out REXxyz origin)
        {
            double xor = GetBoltPosition(true);
            // Starting Y at minus half of dimX centres a plate dimX wide on Y = 0; for example,
            // dimX 200 gives -100 to 100.
            double yor = -FrontPlate.Params.Dimens.dimX / 2.0;

            origin = new REXxyz(xor, yor, 0);

            // The axes are fixed global unit vectors, so the beam angle is not applied to this
            // frame.
            myXOrt = new REXxyz(1, 0, 0);
            myYOrt = new REXxyz(0, 1, 0);
            myZOrt = new REXxyz(0, 0, 1);
        }
    }
}

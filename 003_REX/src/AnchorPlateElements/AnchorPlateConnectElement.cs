/*
 * Builds the solid of the anchor plate under a steel column base and reports its material. The
 * plate's parameters live in the connection's column data and are reached through the AnchorPlate
 * property. GetSolid places the plate at the public origin point. Its height comes from the
 * connection's base level less the anchor's L2 value and the plate thickness. Round and
 * rectangular plates are built, and other cases give no solid.
 */
using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.Common.Revit.Steel.Connections;
using REX.ContentGenerator.Geometry;
using ConnectionBase;
using SteelConnections;
using AnchorPlateParams = REX.DSteelConnColumnB.Data.AnchorPlateParams;
using AnchorParams = REX.DSteelConnColumnB.Data.AnchorParams;


namespace AnchorPlateElements
{
    sealed class AnchorPlateConnectElement : ConnectElementBase, IConnectElement
    {
        public REXxyz origin = new REXxyz();
        public AnchorPlateConnectElement( SteelColumnConnection conn )
            : base( conn )
        {
            materialName = "Material - anchor plate";
        }

        #region
        public AnchorPlateParams AnchorPlate
        {
            get { return connection.ColumnData.Anchors.AnchorPlate; }
            set { connection.ColumnData.Anchors.AnchorPlate = value; }
        }
        #endregion

        /// <summary>
        /// Z at which the plate solid starts: base level minus L2 minus plate thickness; e.g. base
        /// level 0, L2 0.05 and thickness 0.02 give -0.07.
        /// </summary>
        public double GetAdditionalZOffset()
        {
            return connection.Angles.GetBaseLevel() - connection.Holes.AnchorData.Tigle.L2 - AnchorPlate.thick;
        }

        public REXSolid BuildPlateSolid( REXxyz pin )
        {
            // No plate is built when it is switched off or the anchors are of the rod or simple
            // type, and callers get null.
            if( !AnchorPlate.exist || 
                AnchorParams.AnchorType.rod == connection.Holes.AnchorData.Type || 
                AnchorParams.AnchorType.simple == connection.Holes.AnchorData.Type )
                return null;
            REXxyz shiftSolidVec = new REXxyz( pin.x, pin.y, GetAdditionalZOffset() );
            REXxyz xaxis = new REXxyz( 1, 0, 0 );
            REXxyz yaxis = new REXxyz( 0, 1, 0 );
            REXxyz normal = new REXxyz( 0, 0, 1 );
            REXSolid ret = null;
            if( AnchorPlate.type == AnchorPlateParams.AnchorPlateType.tube ) 
            {
                REXSolid anchor = new REXExtrusion( AnchorPlate.thick, false );
                anchor.StartContour( shiftSolidVec, normal );
                // For the tube type, length serves as the diameter of a disc centred on pin and
                // extruded by the thickness.
                anchor.Circle( 0.5 * AnchorPlate.length );
                ret = anchor;
            }
            else if( AnchorPlate.type == AnchorPlateParams.AnchorPlateType.rect )
            {
                // The rectangle is given by its corner, so half the length and width are taken off
                // to centre it on pin; length 0.4 and width 0.3 at pin (0,0) put the corner at
                // (-0.2,-0.15).
                shiftSolidVec.x = shiftSolidVec.x - 0.5 * AnchorPlate.length;
                shiftSolidVec.y = shiftSolidVec.y - 0.5 * AnchorPlate.width;
                RectanglePlate plate = new RectanglePlate( xaxis, yaxis, normal, 
                    shiftSolidVec, AnchorPlate.length, AnchorPlate.width, AnchorPlate.thick );
                ret = plate.GetSolid();
            }
            // Any other plate type leaves ret null.
            return ret;
        }

        public REXSolid GetSolid()
        {
            return BuildPlateSolid( origin );
        }

        public override string GetMaterial( bool aIsRevit )
        {
            // Outside Revit the material chosen in the plate parameters is used; in Revit it is
            // the fixed label set in the constructor.
            if( !aIsRevit )
            {
                return AnchorPlate.materialName;
            }
            return materialName;
        }
    }
}

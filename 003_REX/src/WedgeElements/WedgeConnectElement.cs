/*
 * Builds the solid of the wedge set under a column base and reports its material. GetSolid picks
 * the shape by wedge type: a profile type draws the first contour of a catalogue section, an x
 * type draws a square or plus-shaped outline from the thickness and width, and the no type gives
 * nothing. Both shapes start at level 0, given by GetLowLevel, use a downward normal and are
 * extruded by the wedge length. The material label is set on whatever solid results.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.Common.Revit.Steel.Connections;
using REX.ContentGenerator.Geometry;
using ConnectionBase;
using SteelConnections;
using WedgeParams = REX.DSteelConnColumnB.Data.WedgeParams;


namespace WedgeElements
{
    class WedgeConnectElement : ConnectElementBase, IConnectElement
    {
        public WedgeConnectElement( SteelColumnConnection conn )
            : base( conn )
        {
            materialName = "Material - wedge";
        }

        #region Public methods

        public WedgeParams Wedge
        {
            get
            {
                return connection.ColumnData.Wedge;
            }
            set
            {
                connection.ColumnData.Wedge = value;
            }
        }

        public double GetLowLevel()
        {
            return 0.0;
        }

        public REXExtrusion BuildWedgeSolid()
        {
            // thick and width act as the arm width a and the overall span b of the cross.
            double a = Wedge.thick;
            double b = Wedge.width;

            if( REXGeomUtilityBase.IsZero( a ) && REXGeomUtilityBase.IsZero( b ) )
                return null;
            // With only a thickness given, it becomes the side of a square: b takes its value and
            // a is cleared.
            if( !REXGeomUtilityBase.IsZero( a ) && REXGeomUtilityBase.IsZero( b ) )
            {
                b = a;
                a = 0;
            }
            // Equal values also fall back to a square.
            if( REXGeomUtilityBase.IsEqual( a, b ) )
                a = 0;

            // halfW is the length of each arm beyond the centre square, and c is cos 45°, used for
            // axes turned 45° in plan.
            double halfW = ( b - a ) * ( 0.5 );
            double sqrt2 = Math.Sqrt( 2 );
            double c = sqrt2 * ( 0.5 );
            REXExtrusion wedge = new REXExtrusion( Wedge.length, false );
            double dY = halfW * c;
            double dX = ( a + halfW ) * c;
            double startZ = GetLowLevel();
            REXxyz xaxis = new REXxyz( c, c, 0 );
            REXxyz yaxis = new REXxyz( -c, c, 0 );
            REXxyz normal = new REXxyz( 0, 0, -1 );

            if( REXGeomUtilityBase.IsZero( a ) )
            {
                // For the square, halfW is reset to the full side b and the contour is offset by
                // half of it, so the square is centred.
                halfW = b;
                wedge.StartContour( new REXxyz( 0, 0, 0 ),
                                    new REXxyz( -halfW * 0.5, -halfW * 0.5, 0 ),
                                    xaxis,
                                    yaxis,
                                    normal );
                wedge.LineToX( halfW );
                wedge.LineToY( halfW );
                wedge.LineToX( -halfW );
                wedge.LineToY( -halfW );

            }
            else
            {
                // (-dY, -dX) is the corner (-a/2-halfW, -a/2) written in the turned axes, which
                // centres the cross on the origin.
                REXxyz start = new REXxyz( -dY, -dX, startZ );
                wedge.StartContour( start,
                                    new REXxyz( 0, 0, 0 ),
                                    xaxis,
                                    yaxis,
                                    normal );
                // The twelve steps sum to zero in X and in Y, closing a plus shape; e.g. b 0.1 and
                // a 0.02 give halfW 0.04, arms 0.02 wide and a span of 0.1.
                wedge.LineToX( halfW );
                wedge.LineToY( -halfW );
                wedge.LineToX( a );
                wedge.LineToY( halfW );
                wedge.LineToX( halfW );
                wedge.LineToY( a );
                wedge.LineToX( -halfW );
                wedge.LineToY( halfW );
                wedge.LineToX( -a );
                wedge.LineToY( -halfW );
                wedge.LineToX( -halfW );
                wedge.LineToY( -a );
            }
            return wedge;
        }

        private REXExtrusion GetSolidFromSection()
        {
            REXExtrusion solid = new REXExtrusion( Wedge.length, false );

            // Only the first contour of the section's shape is drawn; a missing section, shape or
            // element list gives null.
            Contour_Section section = connection.Extension.RevitFactoryAccess.GetSectionContour( Wedge.section.name );
            if( null == section || ( null == section.Shape ) || ( 1 > section.Shape.Count ) )
            {
                return null;
            }
            ContourCont sh = section.Shape[ 0 ];
            List<ContourElem> conts = sh.ElemList;
            if( null == conts || ( 0 == conts.Count ) )
            {
                return null;
            }
            REXxyz startPoint = new REXxyz( 0, 0, GetLowLevel() );
            // These axes map section X to -Y and section Y to X, turning the profile a quarter
            // turn in plan.
            REXxyz xaxis = new REXxyz( 0, -1, 0 );
            REXxyz yaxis = new REXxyz( 1, 0, 0 );
            REXxyz normal = new REXxyz( 0, 0, -1 );
            bool isFirst = false;
            // The contour is opened at the start of the first arc or line; elements of other types
            // are skipped.
            foreach( ContourElem elem in conts )
            {
                switch( elem.ElemType )
                {
                    case EContElemType.Arc:
                        {
                            ContourArc arc = elem as ContourArc;
                            if( !isFirst )
                            {
                                solid.StartContour( startPoint, arc.Start, xaxis, yaxis, normal );
                                isFirst = true;
                            }
                            solid.ArcTo( arc.End, arc.GetMiddlePoint() );
                        }
                        break;
                    case EContElemType.Line:
                        {
                            ContourLine line = elem as ContourLine;
                            if( !isFirst )
                            {
                                solid.StartContour( startPoint, line.Start, xaxis, yaxis, normal );
                                isFirst = true;
                            }
                            solid.LineTo( line.End );
                        }
                        break;
                }
            }
            return solid;
        }

        public REXSolid GetSolid()
        {
            if( Wedge.type == WedgeParams.Types.no )
                return null;

            REXSolid solid = null;
            if( WedgeParams.Types.prof == Wedge.type )
            {
                solid = GetSolidFromSection();
            }
            else if( WedgeParams.Types.x == Wedge.type )
            {
                solid = BuildWedgeSolid();
            }
            // Types other than prof and x leave solid null, so the material is set only when a
            // solid was built.
            if( null != solid )
                solid.SetMaterial( this.materialName );

            return solid;
        }

        #endregion

        public override string GetMaterial( bool isRevit )
        {
            if( !isRevit )
            {
                // Outside Revit the material of the wedge's section is used.
                return Wedge.section.materialName;
            }
            return materialName;
        }
    }
}

/*
 * Draws road alignments, cross-section stations, terrain points, abutment and pier markers and a
 * labelled grid in a zoomable, pannable Windows Forms control, in plan or elevation. Set* and
 * Show* methods store model data as ShapeItem and Marker entries in land coordinates.
 * ConvDataToViewGraph fits a ConvCoord to their padded extent, and ChangeMaxMinPixel caches a
 * screen point for each land point. Painting and hover hit-testing read only those cached points,
 * so loading, zoom, pan, resize and scale changes move the window, recompute screen points, then
 * invalidate. Mouse handlers share fields for pan, zone, drag and highlight state.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Road
{
    using Autodesk.REX.Controls;
    using REX.Bridges.Common.Extension;
    using REX.Bridges.Common.Resources.Images;
    using REX.Bridges.Common.Resources.Strings;
    using RoadDataModel.Common;
    using RoadDataModel.Curves.Common;
    using RoadDataModel.Curves.Vertical;
    using RoadDataModel.Road;
    using RoadDataModel.Topography;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Linq;
    using System.Windows.Forms;

    /// <summary>
    /// This control for display road.
    /// </summary>
    public class BViewRoad : BExtensionControl
    {
        #region Data
        /// <summary>Width of control legend.</summary>
        private int widthLegend;

        /// <summary>Height of control top legend.</summary>
        private int heightTopLegend = 30;

        /// <summary>Space between the canvas and the left legend.</summary>
        private int legendSpacing = 10;

        /// <summary>Type of grid.</summary>
        public enum GridType
        {
            /// <summary>Not grid.</summary>
            none = 0,

            /// <summary>Grid is points.</summary>
            points = 1,

            /// <summary>Grid is lines.</summary>
            lines = 2
        }

        /// <summary>Position of the legend.</summary>
        public enum legendType
        {
            /// <summary>No legend.</summary>
            none = 0,

            /// <summary>Legend on the side.</summary>
            left = 1,

            /// <summary>Legend above the canvas.</summary>
            above = 2
        }

        /// <summary>View directions of road.</summary>
        public enum ViewDirection
        {
            /// <summary>Plane view of road.</summary>
            plane = 1,

            /// <summary>Elevation view of road.</summary>
            elevation = 2
        }

        /// <summary>Conversion coordinates class.</summary>
        public class ConvCoord
        {
            /// <summary>Scale type of conversion.</summary>
            public enum ScaleTypeEnum
            {
                /// <summary>Value scale X and Y are differents.</summary>
                differentXY = 1,

                /// <summary>Value scale X and Y are identical.</summary>
                identicalXY = 2
            }

            /// <summary>
            /// ConvCoord maps land coordinates to canvas pixels and back. It holds the full extent
            /// (totalLandMin/Max), the shown window (landMin/Max), the canvas size (viewMax) and
            /// the pixels per land unit on each axis (landScale). Screen X grows right from
            /// landMin.X, and screen Y is flipped so that land Y grows upward. Most window changes
            /// go through ToFitLand, which also recomputes the scale; ChangeViewMaxInPixel adjusts
            /// the window or scale on resize.
            /// </summary>
            private ConvCoord.ScaleTypeEnum scaleType = ConvCoord.ScaleTypeEnum.identicalXY;

            /// <summary>Scale from land to screen.</summary>
            public RoadDataModel.Common.SpaceXYZ LandScale { get { return landScale; } }

            /// <summary>Point of land min.</summary>
            public RoadDataModel.Common.SpaceXYZ LandMin { get { return landMin; } }

            /// <summary>Point of land max.</summary>
            public RoadDataModel.Common.SpaceXYZ LandMax { get { return landMax; } }

            /// <summary>Get or set type of scale X and Y.</summary>
            public ConvCoord.ScaleTypeEnum ScaleType
            {
                get { return scaleType; }
                set
                {
                    // The mode must be stored before refitting, because ToFitLand pads the window
                    // differently in each mode.
                    scaleType = value;
                    // ToFitLand(null, null) resets the window to the full extent, so changing the
                    // scale type discards any zoom or pan.
                    ToFitLand(null, null);
                }
            }

            /// <summary>Default constructor.</summary>
            public ConvCoord()
            {
                // Fallback state used when nothing is loaded: a 10 by 10 land square at the origin
                // with scale 1. ConvDataToViewGraph returns an instance built this way when there
                // are no shapes and no visible terrain.
                totalLandMin = new RoadDataModel.Common.SpaceXYZ(0, 0, 0);
                totalLandMax = new RoadDataModel.Common.SpaceXYZ(10, 10, 0);

                landMin = new RoadDataModel.Common.SpaceXYZ(0, 0, 0);
                landMax = new RoadDataModel.Common.SpaceXYZ(10, 10, 0);

                // With viewMax at 10 by 10 pixels and scale 1, the 10 by 10 land square maps one
                // unit to one pixel.
                viewMax = new PointF(10, 10);
                scaleType = ConvCoord.ScaleTypeEnum.identicalXY;
                landScale = new RoadDataModel.Common.SpaceXYZ(1, 1, 1);
            }

            /// <summary>Constructor.</summary>
            /// <param name="_viewMax">Max sieze of clint view.</param>
            /// <param name="_totalLandMin">Point min of land.</param>
            /// <param name="_totalLandMax">Point max of land.</param>
            /// <param name="_scaleType">Type scale X and Y.</param>
            public ConvCoord(PointF _viewMax, RoadDataModel.Common.SpaceXYZ _totalLandMin, RoadDataModel.Common.SpaceXYZ _totalLandMax, ConvCoord.ScaleTypeEnum _scaleType)
            {
                // If either extent point is null, every field stays at its default and no fit
                // happens. ConvDataToViewGraph, the caller shown here, always passes two non-null
                // points.
                if (_totalLandMin != null && _totalLandMax != null)
                {
                    // The total extent keeps the caller's objects; only the window gets clones.
                    totalLandMin = _totalLandMin;
                    totalLandMax = _totalLandMax;
                    // The window starts as clones because ToFitLand edits landMin and landMax in
                    // place, and the stored total extent must not move with them.
                    landMin = totalLandMin.Clone();
                    landMax = totalLandMax.Clone();
                    viewMax = _viewMax;
                    // The scale type is set before fitting because ToFitLand chooses its padding
                    // from it.
                    scaleType = _scaleType;
                    // Passing the clones themselves makes them the window objects; ToFitLand then
                    // pads one axis and derives landScale.
                    ToFitLand(landMin, landMax);
                }
            }

            /// <summary>Etablish landScale by values max and min.</summary>
            /// <returns>The point landscale.</returns>
            private RoadDataModel.Common.SpaceXYZ LandScale_ByMaxMin()
            {
                // Scale is pixels per land unit on each axis. For a 400 by 200 canvas and a window
                // 0..100 on both axes, X gets 400 / 100 = 4 and Y gets 200 / 100 = 2. In
                // identicalXY mode both take the smaller value, 2, so the whole window fits.
                if (((TemporaryXYZ)landMax).X - ((TemporaryXYZ)landMin).X != 0 && ((TemporaryXYZ)landMax).Y - ((TemporaryXYZ)landMin).Y != 0)
                {
                    // A zero canvas dimension gives scale 1 on that axis instead of a zero scale.
                    double _ScaleX = viewMax.X == 0 ? 1 : viewMax.X / (((TemporaryXYZ)landMax).X - ((TemporaryXYZ)landMin).X);
                    double _ScaleY = viewMax.Y == 0 ? 1 : viewMax.Y / (((TemporaryXYZ)landMax).Y - ((TemporaryXYZ)landMin).Y);
                    // Z is never scaled; only X and Y reach the screen.
                    double _ScaleZ = 1;
                    if (scaleType == ConvCoord.ScaleTypeEnum.identicalXY)
                    {
                        if (_ScaleX > _ScaleY)
                        {
                            _ScaleX = _ScaleY; // Find scale min.
                        }
                        else
                        {
                            _ScaleY = _ScaleX; // Find scale min.
                        }
                    }
                    return new RoadDataModel.Common.SpaceXYZ(_ScaleX, _ScaleY, _ScaleZ);
                }
                // For a window with zero width or height, the previous landScale object is
                // returned unchanged. Before the first fit that is null, which ToFitLand checks
                // for.
                return landScale;
            }

            /// <summary>Set land minimum and land maximum.</summary>
            /// <param name="lMin">Minumu land.</param>
            /// <param name="lMax">Maximum land.</param>
            internal void ToFitLand(RoadDataModel.Common.SpaceXYZ lMin, RoadDataModel.Common.SpaceXYZ lMax)
            {
                //  Keep the data to compare how they have changed in this function.
                RoadDataModel.Common.SpaceXYZ landMinOrg = (this.landMin != null) ? (this.landMin.Clone()) : totalLandMin;
                RoadDataModel.Common.SpaceXYZ landMaxOrg = (this.landMax != null) ? (this.landMax.Clone()) : totalLandMin;
                // A missing scale falls back to 1 on each axis; these three copies are what the
                // range check at the end restores, axis by axis.
                RoadDataModel.Common.SpaceXYZ landScaleOrg = (this.landScale != null) ? (this.landScale.Clone()) : new RoadDataModel.Common.SpaceXYZ(1, 1, 1);

                // When lMin is null, the window is first reset to clones of the total extent. Any
                // non-null argument then replaces that corner. Zoom all passes (null, null); zoom,
                // pan and wheel pass fresh corner objects, which become the window and are padded
                // in place below.
                if (lMin == null && lMin == null)
                {
                    landMin = totalLandMin.Clone();
                    landMax = totalLandMax.Clone();
                }
                if (lMin != null)
                {
                    // The caller's object becomes the window corner itself, so the edits below
                    // change it.
                    landMin = lMin;
                }
                if (lMax != null)
                {
                    landMax = lMax;
                }
                // Spans are absolute, so a window whose min exceeds its max on an axis is still
                // measured by its width here.
                double xLand = Math.Abs(((TemporaryXYZ)landMax).X - ((TemporaryXYZ)landMin).X);
                double yLand = Math.Abs(((TemporaryXYZ)landMax).Y - ((TemporaryXYZ)landMin).Y);
                // In differentXY mode an axis is widened only when it is narrower than
                // viewMinPixelSizeForDifferentXY, 2 land units on X and on Y. For example, a
                // window 0.5 units wide gains (2 - 0.5) / 2 = 0.75 on each side and ends up
                // exactly 2 wide. This keeps a flat profile from producing an enormous scale.
                if (scaleType == ConvCoord.ScaleTypeEnum.differentXY)
                {
                    double min = ((TemporaryXYZ)viewMinPixelSizeForDifferentXY).X;
                    if (xLand < min)
                    {
                        xLand = (min - xLand) / 2;
                        ((TemporaryXYZ)landMin).X = ((TemporaryXYZ)landMin).X - xLand;
                        ((TemporaryXYZ)landMax).X = ((TemporaryXYZ)landMax).X + xLand;
                    }
                    min = ((TemporaryXYZ)viewMinPixelSizeForDifferentXY).Y;
                    if (yLand < min)
                    {
                        // Same rule on Y, with half the shortfall added on each side so that the
                        // centre stays put.
                        yLand = (min - yLand) / 2;
                        ((TemporaryXYZ)landMin).Y = ((TemporaryXYZ)landMin).Y - yLand;
                        ((TemporaryXYZ)landMax).Y = ((TemporaryXYZ)landMax).Y + yLand;
                    }
                }

                if (scaleType == ConvCoord.ScaleTypeEnum.identicalXY)
                {
                    // diffAsixes is half the amount the X range must grow for the window to take
                    // the canvas aspect ratio. Canvas 400 by 200, window 100 by 100: 0.5 * (100 *
                    // 400 / 200 - 100) = 50, so X becomes -50..150 (200 wide) and both scales come
                    // out at 2. A positive result widens X; a negative one widens Y instead; zero
                    // leaves the window alone.
                    double diffAsixes = 0.5 * (yLand * viewMax.X / viewMax.Y - xLand);
                    if (diffAsixes > 0)
                    {
                        ((TemporaryXYZ)landMin).X = ((TemporaryXYZ)landMin).X - diffAsixes;
                        ((TemporaryXYZ)landMax).X = ((TemporaryXYZ)landMax).X + diffAsixes;
                    }
                    else if (diffAsixes < 0)
                    {
                        // Turns the negative X surplus into the matching Y padding. A 300 by 100
                        // window on the same canvas gives diffAsixes = -50, so Y grows by 50 * 200
                        // / 400 = 25 on each side to 150 tall, and 300 / 150 again equals 400 /
                        // 200.
                        diffAsixes = -diffAsixes * viewMax.Y / viewMax.X;
                        ((TemporaryXYZ)landMin).Y = ((TemporaryXYZ)landMin).Y - diffAsixes;
                        ((TemporaryXYZ)landMax).Y = ((TemporaryXYZ)landMax).Y + diffAsixes;
                    }
                }
                // The scale is derived only after the window has its final shape, so in
                // identicalXY mode both axes get the same value.
                landScale = LandScale_ByMaxMin();
                if (landScale != null)
                {
                    // Scales below 0.005 or above 1000 pixels per land unit are refused. That axis
                    // goes back to the window and scale it had before this call, which is what
                    // limits how far zoom in and zoom out can go. X and Y are checked separately,
                    // so in differentXY mode one axis can change while the other is held.
                    if (((TemporaryXYZ)landScale).X < 0.005 || ((TemporaryXYZ)landScale).X > 1000)
                    {
                        ((TemporaryXYZ)landMin).X = ((TemporaryXYZ)landMinOrg).X;
                        ((TemporaryXYZ)landMax).X = ((TemporaryXYZ)landMaxOrg).X;
                        ((TemporaryXYZ)landScale).X = ((TemporaryXYZ)landScaleOrg).X;
                    }

                    if (((TemporaryXYZ)landScale).Y < 0.005 || ((TemporaryXYZ)landScale).Y > 1000)
                    {
                        ((TemporaryXYZ)landMin).Y = ((TemporaryXYZ)landMinOrg).Y;
                        ((TemporaryXYZ)landMax).Y = ((TemporaryXYZ)landMaxOrg).Y;
                        ((TemporaryXYZ)landScale).Y = ((TemporaryXYZ)landScaleOrg).Y;
                    }
                }
            }

            /// <summary>Set size of clint view.</summary>
            /// <param name="_viewMax">New size.</param>
            internal void ChangeViewMaxInPixel(PointF _viewMax)
            {
                // On resize, identicalXY keeps the scale and extends the window from its min
                // corner: widening the canvas from 400 to 500 pixels at scale 2 adds 100 / 2 = 50
                // land units to landMax.X. differentXY instead stretches the scale by the size
                // ratio, 500 / 400 = 1.25, and keeps the window.
                bool _identicalXY = scaleType == ConvCoord.ScaleTypeEnum.identicalXY; //  Is scale x and scale y identical?
                if (_identicalXY)
                {
                    ((TemporaryXYZ)landMax).X = ((TemporaryXYZ)landMax).X + (_viewMax.X - viewMax.X) / ((TemporaryXYZ)landScale).X; //  Etablish landMax point.
                    ((TemporaryXYZ)landMax).Y = ((TemporaryXYZ)landMax).Y + (_viewMax.Y - viewMax.Y) / ((TemporaryXYZ)landScale).Y; //  Etablish landMax point.
                }
                else
                {
                    ((TemporaryXYZ)landScale).X = (double)_viewMax.X / (double)viewMax.X * ((TemporaryXYZ)landScale).X;
                    ((TemporaryXYZ)landScale).Y = (double)_viewMax.Y / (double)viewMax.Y * ((TemporaryXYZ)landScale).Y;
                }
                // viewMax is updated last because both branches above need the old canvas size.
                viewMax = _viewMax;
            }

            /// <summary>Conversion point X, Y, Z in screen point X, Y.</summary>
            /// <param name="_spaceXyz">Land point.</param>
            /// <returns>Screen point X, Y.</returns>
            internal PointF ConvertToScreenXY(RoadDataModel.Common.SpaceXYZ _spaceXyz)
            {
                // The land point is offset from landMin, scaled, rounded to decimalRound places,
                // and then Y is flipped against viewMax.Y. With landMin (10, 10), scale 2 and a
                // canvas 200 pixels tall, land (60, 30) gives x = 100 and y = 40, so the screen
                // point is (100, 160).
                double x = Math.Round(((TemporaryXYZ)_spaceXyz).X - ((TemporaryXYZ)landMin).X, decimalRound),
                    y = Math.Round(((TemporaryXYZ)_spaceXyz).Y - ((TemporaryXYZ)landMin).Y, decimalRound);
                // Without a scale the raw land offset is used, as if the scale were 1.
                if (landScale != null)
                {
                    x = Math.Round((((TemporaryXYZ)_spaceXyz).X - ((TemporaryXYZ)landMin).X) * ((TemporaryXYZ)landScale).X, decimalRound);
                    y = Math.Round((((TemporaryXYZ)_spaceXyz).Y - ((TemporaryXYZ)landMin).Y) * ((TemporaryXYZ)landScale).Y, decimalRound);
                }
                // Results outside the Int32 range come back as (0, 0) instead of being cast.
                // Points far off-screen in a deep zoom therefore land on the canvas corner rather
                // than producing huge floats.
                if ((x > 2147483647 || x < -2147483648) ||
                    (y > 2147483647 || y < -2147483648))
                {
                    return new PointF(0, 0);
                }
                // Subtracting from viewMax.Y puts land Y increasing upward on a screen whose Y
                // grows downward.
                return new PointF((float)x, viewMax.Y - (float)y);
            }

            /// <summary>Conversion screen point X, Y in point land.</summary>
            /// <param name="_screenXyz">Screen point X, Y.</param>
            /// <returns>Lan point.</returns>
            internal RoadDataModel.Common.SpaceXYZ ConvertToLandXyz(PointF _screenXyz)
            {
                // Inverse of ConvertToScreenXY, without rounding. With the same numbers, screen
                // (100, 160) gives (100 / 2 + 10, (200 - 160) / 2 + 10) = (60, 30). Z is always 0,
                // and landScale must be set.
                return new RoadDataModel.Common.SpaceXYZ(_screenXyz.X / ((TemporaryXYZ)landScale).X + ((TemporaryXYZ)landMin).X, (viewMax.Y - _screenXyz.Y) / ((TemporaryXYZ)landScale).Y + ((TemporaryXYZ)landMin).Y, 0);
            }

            /// <summary>Conversion land point in screen point.</summary>
            /// <param name="_landXyz">Land point.</param>
            /// <returns>Screen point.</returns>
            internal RoadDataModel.Common.SpaceXYZ ConvertToScreenSpaceXyz(RoadDataModel.Common.SpaceXYZ _landXyz)
            {
                // Same mapping as ConvertToScreenXY, but unrounded and without the Int32 guard,
                // and returned as a SpaceXYZ. The grid code uses it for fractional pixel
                // positions.
                return new RoadDataModel.Common.SpaceXYZ((((TemporaryXYZ)_landXyz).X - ((TemporaryXYZ)landMin).X) * ((TemporaryXYZ)landScale).X, viewMax.Y - ((((TemporaryXYZ)_landXyz).Y - ((TemporaryXYZ)landMin).Y) * ((TemporaryXYZ)landScale).Y), 0);
            }

            /// <summary>Conversion point in screen X, Y in land point.</summary>
            /// <param name="_landXyz">Screen point X, Y.</param>
            /// <returns>Land point.</returns>
            internal RoadDataModel.Common.SpaceXYZ ConvertToLandSpaceXyz(RoadDataModel.Common.SpaceXYZ _landXyz)
            {
                // Inverse of ConvertToScreenSpaceXyz: the argument carries screen X and Y, and the
                // result is in land units with Z 0.
                return new RoadDataModel.Common.SpaceXYZ(((TemporaryXYZ)_landXyz).X / ((TemporaryXYZ)landScale).X + ((TemporaryXYZ)landMin).X, (viewMax.Y - ((TemporaryXYZ)_landXyz).Y) / ((TemporaryXYZ)landScale).Y + ((TemporaryXYZ)landMin).Y, 0);
            }

            /// <summary>Conversion value from land to screen.</summary>
            /// <param name="_value">Value in land.</param>
            /// <returns>Value in screen.</returns>
            internal double ConvertToScreenSpace(double _value)
            {
                // Converts a length, not a position: there is no landMin offset and no Y flip, and
                // only the X scale is used, so in differentXY mode a width is measured in
                // horizontal pixels. It returns 0 without a scale, which DrawShape treats as "use
                // the default 5 pixel tick".
                if (landScale != null)
                {
                    return _value * ((TemporaryXYZ)landScale).X;
                }
                return 0;
            }

            /// <summary>Conversion from land to screen.</summary>
            /// <param name="_x">Land axis X.</param>
            /// <param name="_y">Land axis Y.</param>
            /// <returns>Coordinate screen.</returns>
            internal RoadDataModel.Common.SpaceXYZ ConvertToScreenSpace(double _x, double _y)
            {
                if (landScale != null)
                {
                    // Scales a land vector on both axes without offset or flip; used for sizes
                    // rather than positions.
                    return new RoadDataModel.Common.SpaceXYZ(_x * ((TemporaryXYZ)landScale).X, _y * ((TemporaryXYZ)landScale).Y, 0);
                }
                return null;
            }

            /// <summary>Conversion from screen to land.</summary>
            /// <param name="_x">Screen axis X.</param>
            /// <param name="_y">Screen axis Y.</param>
            /// <returns>Coordinate land.</returns>
            internal RoadDataModel.Common.SpaceXYZ ConvertToLandSpace(double _x, double _y)
            {
                if (landScale != null)
                {
                    // Reverse of ConvertToScreenSpace for pixel vectors; null when no scale exists
                    // yet.
                    return new RoadDataModel.Common.SpaceXYZ(_x / ((TemporaryXYZ)landScale).X, _y / ((TemporaryXYZ)landScale).Y, 0);
                }
                return null;
            }

            /// <summary>Number of decimals used to round screen coordinates.</summary>
            private int decimalRound = 5;

            /// <summary>Represents the Scale the Land Min and the Land Max.</summary>
            private RoadDataModel.Common.SpaceXYZ landScale;

            /// <summary>Coordinate land of the total minimum.</summary>
            private RoadDataModel.Common.SpaceXYZ totalLandMin;

            /// <summary>Coordinate land of the total maximum.</summary>
            private RoadDataModel.Common.SpaceXYZ totalLandMax;

            /// <summary>Coordinate land of the displayed minimum.</summary>
            private RoadDataModel.Common.SpaceXYZ landMin;

            /// <summary>Coordinate land of the displayed maximum.</summary>
            private RoadDataModel.Common.SpaceXYZ landMax;

            /// <summary>Screen point max.</summary>
            private PointF viewMax;

            /// <summary>Represents the minimum land size used for type differentXY.</summary>
            private RoadDataModel.Common.SpaceXYZ viewMinPixelSizeForDifferentXY = new RoadDataModel.Common.SpaceXYZ(2, 2, 2);
        }

        /// <summary>Represents the ScaleYX.</summary>
        private ConvCoord convCooor;

        /// <summary>This class represents the content of the picture box.</summary>
        public class CanvasControl : Panel
        {
            /// <summary>Default constructor.</summary>
            public CanvasControl()
            {
                // Deactivate control : crash in design time.
                if (!DesignMode)
                {
                    // Double buffering is requested only outside design mode. OnCanvasPaint also
                    // composes each frame on a bitmap before copying it.
                    DoubleBuffered = true;
                }
                // With UserPaint set, the panel raises Paint for its own drawing, which
                // OnCanvasPaint and OnPaintCore handle.
                SetStyle(ControlStyles.UserPaint, true);
                BackColor = SystemColors.Window;
            }
        }

        /// <summary>Represents terrain points.</summary>
        public class ListSpaceSrn
        {
            /// <summary>Collections points land.</summary>
            private List<RoadDataModel.Common.SpaceXYZ> land = new List<RoadDataModel.Common.SpaceXYZ>();

            /// <summary>Collections points land converted in screen.</summary>
            private List<PointF> screen = new List<PointF>();

            /// <summary>Point max land.</summary>
            private RoadDataModel.Common.SpaceXYZ landMax;

            /// <summary>Point min land.</summary>
            private RoadDataModel.Common.SpaceXYZ landMin;

            /// <summary>Get or set collections points land.</summary>
            public List<RoadDataModel.Common.SpaceXYZ> Land { get { return land; } set { land = value; } }

            /// <summary>Get or set collections points screen.</summary>
            public List<PointF> Screen { get { return screen; } set { screen = value; } }

            /// <summary>Get or set point max land.</summary>
            public RoadDataModel.Common.SpaceXYZ LandMax { get { return landMax; } set { landMax = value; } }

            /// <summary>Get or set point min land.</summary>
            public RoadDataModel.Common.SpaceXYZ LandMin { get { return landMin; } set { landMin = value; } }
        }

        /// <summary>Represents a marker.</summary>
        public class Marker
        {
            /// <summary>Angle type marker.</summary>
            public enum AngleType
            {
                /// <summary>The marker not has angle.</summary>
                None = 0,

                /// <summary>The marker has azimunt in degrees.</summary>
                Azimunth = 1,

                /// <summary>The marker has skew angle in degrees.</summary>
                SkewAngle = 2,

                /// <summary>The marker has azimunt and skew angle in degrees.</summary>
                AzimunthSkewAngle = 3
            }

            /// <summary>Type marker.</summary>
            public enum MarkerTypeEnum
            {
                /// <summary>No marker type.</summary>
                None = 0,

                /// <summary>Abutment marker.</summary>
                Abutment = 1,

                /// <summary>Pier marker.</summary>
                Pier = 2,

                /// <summary>Trim marker.</summary>
                Trim = 3,

                /// <summary>Circle marker.</summary>
                Circle = 4,

                /// <summary>The mark free.</summary>
                Free = 5
            }

            /// <summary>Boolean for visible name.</summary>
            private bool visibleName = true;

            /// <summary>Boolean for visible name.</summary>
            public bool VisibleName { get { return visibleName; } set { visibleName = value; } }

            /// <summary>Name of marker.</summary>
            private string name;

            /// <summary>Id for identifier marker.</summary>
            private int id;

            /// <summary>Color of mark.</summary>
            private Color color;

            /// <summary>width of mark.</summary>
            private int width;

            /// <summary>Length from center point.</summary>
            private double length;

            /// <summary>Computed tangent angle of center position.</summary>
            private double angleTangent;

            /// <summary>Coordinate land of center.</summary>
            private RoadDataModel.Common.SpaceXYZ spaceXyzCenter;

            /// <summary>Coordinate land of start.</summary>
            private RoadDataModel.Common.SpaceXYZ spaceXyzStart;

            /// <summary>Coordinate land of end.</summary>
            private RoadDataModel.Common.SpaceXYZ spaceXyzEnd;

            /// <summary>Coordinate center screen.</summary>
            private PointF screenXYCenter;

            /// <summary>Coordinate start screen.</summary>
            private PointF screenXYStart;

            /// <summary>Coordinate end screen.</summary>
            private PointF screenXYEnd;

            /// <summary>Station of landXyz.</summary>
            private double station;

            /// <summary>Angle azimunth.</summary>
            private double azimunt;

            /// <summary>Angle skew.</summary>
            private double skewAngle;

            /// <summary>Type marker.</summary>
            private MarkerTypeEnum markerType;

            /// <summary>View direction where mark is displayed.</summary>
            private BViewRoad.ViewDirection viewDirection;

            /// <summary>Name of marker.</summary>
            public string Name { get { return name; } set { name = value; } }

            /// <summary>Identifier marker.</summary>
            public int Id { get { return id; } set { id = value; } }

            /// <summary>Color of mark.</summary>
            public Color Color { get { return color; } set { color = value; } }

            /// <summary>Width of mark.</summary>
            public int Width { get { return width; } set { width = value; } }

            /// <summary>Length from center point.</summary>
            public double Length { get { return length; } set { length = value; } }

            /// <summary>Computed tangent angle of center position.</summary>
            public double AngleTangent { get { return angleTangent; } set { angleTangent = value; } }

            /// <summary>Coordinate land of mark.</summary>
            public RoadDataModel.Common.SpaceXYZ SpaceXYZCenter { get { return spaceXyzCenter; } set { spaceXyzCenter = value; } }

            /// <summary>Coordinate land of start.</summary>
            public RoadDataModel.Common.SpaceXYZ SpaceXYZStart { get { return spaceXyzStart; } set { spaceXyzStart = value; } }

            /// <summary>Coordinate land of end.</summary>
            public RoadDataModel.Common.SpaceXYZ SpaceXYZEnd { get { return spaceXyzEnd; } set { spaceXyzEnd = value; } }

            /// <summary>Coordinate screen of mark.</summary>
            public PointF ScreenXYCenter { get { return screenXYCenter; } set { screenXYCenter = value; } }

            /// <summary>Coordinate start screen.</summary>
            public PointF ScreenXYStart { get { return screenXYStart; } set { screenXYStart = value; } }

            /// <summary>Coordinate end screen.</summary>
            public PointF ScreenXYEnd { get { return screenXYEnd; } set { screenXYEnd = value; } }

            /// <summary>Station of marker.</summary>
            public double Station { get { return station; } set { station = value; } }

            /// <summary>Angle azimunth of marker.</summary>
            public double Azimunt { get { return azimunt; } set { azimunt = value; } }

            /// <summary>Angle skew of marker.</summary>
            public double SkewAngle { get { return skewAngle; } set { skewAngle = value; } }

            /// <summary>Type marker.</summary>
            public MarkerTypeEnum MarkerType { get { return markerType; } set { markerType = value; } }

            /// <summary>View direction where mark is displayed.</summary>
            public BViewRoad.ViewDirection ViewDirection { get { return viewDirection; } set { viewDirection = value; } }
        }

        /// <summary>Represents the content of legendContentType.</summary>
        public enum LegendContentType
        {
            /// <summary>Display plane view road only.</summary>
            Road = 2,

            /// <summary>Display profile view road only.</summary>
            RoadProfil = 4,

            /// <summary>Display plane/profile view road and terrain.</summary>
            RoadAndTerrain = 8,

            /// <summary>Display all road imported.</summary>
            AllRoad = 16
        }

        /// <summary>Represents what has to be recomputed in screen coordinates.</summary>
        private enum RefreshMode
        {
            /// <summary>Shapes, markers and terrain.</summary>
            All = 1,

            /// <summary>Markers only.</summary>
            Markers = 2,

            /// <summary>Shapes, markers and terrain after a selection.</summary>
            Selection = 3,

            /// <summary>Terrain only.</summary>
            Terrain = 4,

            /// <summary>Nothing.</summary>
            None = 9,
        }

        /// <summary>Represents the zoom direction.</summary>
        private enum ZoomType
        {
            /// <summary>Zoom in.</summary>
            In = 1,

            /// <summary>Zoom out.</summary>
            Out = 2
        }

        /// <summary>Helper to compute distances between screen points.</summary>
        private class PointDistance
        {
            /// <summary>Distance between two points.</summary>
            /// <param name="pointA">First point.</param>
            /// <param name="pointB">Second point.</param>
            /// <returns>The distance.</returns>
            public static double Distance(PointF pointA, PointF pointB)
            {
                // Straight-line distance in pixels; for example (0, 0) to (3, 4) gives 5. Used to
                // find the vertex of a hovered shape nearest the mouse.
                float dx = pointB.X - pointA.X;
                float dy = pointB.Y - pointA.Y;
                double distance = Math.Sqrt(dx * dx + dy * dy);
                return distance;
            }
        }

        /// <summary>Represents the type path item.</summary>
        private class ShapeItem
        {
            /// <summary>Represents the type of item.</summary>
            internal enum ItemType
            {
                /// <summary>Alignment line.</summary>
                Line = 1,

                /// <summary>Stations of cross sections.</summary>
                Stations = 2,

                /// <summary>Profile.</summary>
                Profile = 3,

                /// <summary>Terrain.</summary>
                Terrain = 4,

                /// <summary>Unspecified - default.</summary>
                None = 999,
            }

            /// <summary>Represents the view where the item is visible.</summary>
            internal enum ItemView
            {
                /// <summary>Only plane view.</summary>
                Plane = 1,

                /// <summary>Only profil view.</summary>
                Elevation = 2,

                /// <summary>Unspecified.</summary>
                None = 999
            }

            /// <summary>Boolean the highlighted flag.</summary>
            private bool highlighted;

            /// <summary>Boolean the visible flag.</summary>
            private bool visible;

            /// <summary>Crossections.</summary>
            private BindingList<RoadDataModel.Road.CrossSection> crossSections;

            /// <summary>Points screen.</summary>
            private PointF[] points;

            /// <summary>Boolean the flag width color.</summary>
            private bool usedFlagWidthColor;

            /// <summary>Point land max.</summary>
            private RoadDataModel.Common.SpaceXYZ landMax;

            /// <summary>Point land min.</summary>
            private RoadDataModel.Common.SpaceXYZ landMin;

            /// <summary>Path graphics.</summary>
            private GraphicsPath pathGraphics;

            /// <summary>Item type.</summary>
            private ItemType itemType = ItemType.None;

            /// <summary>Item visibility.</summary>
            private ItemView itemVisibility = ItemView.Plane;

            /// <summary>Road ID.</summary>
            private int roadId = -1;

            /// <summary>Road name.</summary>
            private string roadName = string.Empty;

            /// <summary>Alignment ID.</summary>
            private int alignmentId = -1;

            /// <summary>Alignment name.</summary>
            private string alignmentName = string.Empty;

            /// <summary>Boolean the visible text.</summary>
            private bool visibleText = true;

            /// <summary>Order idem shape.</summary>
            private int order = -1;

            /// <summary>Id for selection.</summary>
            private int selected = -1;

            /// <summary>Flag is axis.</summary>
            private bool isAxis = true;

            /// <summary>All points landxyz.</summary>
            private List<RoadDataModel.Common.SpaceXYZ> pointlandXyz = new List<RoadDataModel.Common.SpaceXYZ>();

            /// <summary>List angles part crosssection.</summary>
            private List<double?> angleListsPartCSec = new List<double?>();

            /// <summary>Color item shape.</summary>
            private Color colorItem = Color.Black;

            /// <summary>Width default item shape.</summary>
            private float widthDefault = 1;

            /// <summary>Default constructor.</summary>
            public ShapeItem()
            {
            }

            /// <summary>Constructor.</summary>
            /// <param name="_roadID">Road ID.</param>
            /// <param name="_roadName">Road name.</param>
            /// <param name="_alignID">Alignment ID.</param>
            /// <param name="_alignName">Alignment name.</param>
            /// <param name="_shapeType">Shape item.</param>
            public ShapeItem(int _roadID, string _roadName, int _alignID, string _alignName, ItemType _shapeType)
            {
                // Only identity and kind are set here. Points, extents, colour and order are
                // filled in by the Create* methods, Points only once ChangeMaxMinPixel runs, and
                // Path only once DrawShape runs. Selected stays -1 except for overlays from
                // SelectAligmentPart, and Order stays -1 unless a builder assigns one.
                roadId = _roadID; roadName = _roadName; alignmentId = _alignID; alignmentName = _alignName; itemType = _shapeType;
            }

            /// <summary>Get or set shape type.</summary>
            internal ItemType ShapeType { get { return itemType; } set { itemType = value; } }

            /// <summary>Get or set shape visibility.</summary>
            internal ItemView ShapeVisibility { get { return itemVisibility; } set { itemVisibility = value; } }

            /// <summary>Get or set road ID.</summary>
            internal int RoadID { get { return roadId; } set { roadId = value; } }

            /// <summary>Get or set road name.</summary>
            internal string RoadName { get { return roadName; } set { roadName = value; } }

            /// <summary>Get or set alignment ID.</summary>
            internal int AlignmentID { get { return alignmentId; } set { alignmentId = value; } }

            /// <summary>Get or set alignment name.</summary>
            internal string AlignementName { get { return alignmentName; } set { alignmentName = value; } }

            /// <summary>Get or set visible text.</summary>
            internal bool VisibleText { get { return visibleText; } set { visibleText = value; } }

            /// <summary>Get or set order idem shape.</summary>
            internal int Order { get { return order; } set { order = value; } }

            /// <summary>Get or set highlighted flag.</summary>
            internal bool Highlighted { get { return highlighted; } set { highlighted = value; } }

            /// <summary>Get or set id selected shape.</summary>
            internal int Selected { get { return selected; } set { selected = value; } }

            /// <summary>Get or set is axis boolean.</summary>
            internal bool IsAxis { get { return isAxis; } set { isAxis = value; } }

            /// <summary>Get or set visible.</summary>
            internal bool Visible { get { return visible; } set { visible = value; } }

            /// <summary>Get or set points land in SpaceXyz.</summary>
            internal List<RoadDataModel.Common.SpaceXYZ> LandXyz { get { return pointlandXyz; } set { pointlandXyz = value; } }

            /// <summary>Get or set cross sections.</summary>
            internal BindingList<RoadDataModel.Road.CrossSection> CrossSections { get { return crossSections; } set { crossSections = value; } }

            /// <summary>Get or set lists angles part crosssections.</summary>
            internal List<double?> AngleLists { get { return angleListsPartCSec; } set { angleListsPartCSec = value; } }

            /// <summary>Get or set points screen.</summary>
            internal PointF[] Points { get { return points; } set { points = value; } }

            /// <summary>Get or set color item shape.</summary>
            internal Color ColorItem { get { return colorItem; } set { colorItem = value; } }

            /// <summary>Get or set width line item shape.</summary>
            internal float WidthLine { get { return widthDefault; } set { widthDefault = value; } }

            /// <summary>Get or set boolean to use width of the road.</summary>
            internal bool UsedWidthWithColor { get { return usedFlagWidthColor; } set { usedFlagWidthColor = value; } }

            /// <summary>Get or set point land max.</summary>
            internal RoadDataModel.Common.SpaceXYZ LandMax { get { return landMax; } set { landMax = value; } }

            /// <summary>Get or set point land min.</summary>
            internal RoadDataModel.Common.SpaceXYZ LandMin { get { return landMin; } set { landMin = value; } }

            /// <summary>Get or set path.</summary>
            internal GraphicsPath Path { get { return pathGraphics; } set { pathGraphics = value; } }
        }
        //=========Declaration variables============

        /// <summary>Display of the cross section.</summary>
        private BDisplayCrossSection displayCrossSection;

        /// <summary>Position of the legend.</summary>
        private legendType legendTop;

        /// <summary>Visible cross section display.</summary>
        private bool visibleDisplayCrossSection;

        /// <summary>Roads displayed.</summary>
        private List<RoadDataModel.Road.RoadDefinition> roads;

        /// <summary>Last selector id.</summary>
        private int selectorId;

        /// <summary>Last shape order.</summary>
        private int shapeOrder;

        /// <summary>Last marker id.</summary>
        private int markerId;

        /// <summary>Connect line.</summary>
        private bool connectLine;

        /// <summary>Visible terrain.</summary>
        private bool visibleTerrain;

        /// <summary>Visible rectangle terrain.</summary>
        private bool visibleRectTerrain;

        /// <summary>Corners of the terrain rectangle.</summary>
        private List<RoadDataModel.Common.SpaceXYZ> terrainRectangle;

        /// <summary>Previous location of the mouse.</summary>
        private Point previousMouseLocation;

        /// <summary>Is a zone being selected.</summary>
        private bool isSelectingZone;

        /// <summary>Is the selected zone moving.</summary>
        private bool isZoneMoving;

        /// <summary>Is the legend being dragged.</summary>
        private bool isDraggingLegend;

        /// <summary>Visible menu cross section display.</summary>
        private bool visibleMenuDisplayCrossSection;

        /// <summary>Color station alignment.</summary>
        private bool stationIsGray;

        /// <summary>Length unit factor.</summary>
        private double unitFactor = 1;

        /// <summary>Type of grid display.</summary>
        private GridType gridType = GridType.points;

        /// <summary>Scale type X and Y.</summary>
        private ConvCoord.ScaleTypeEnum scaleType = ConvCoord.ScaleTypeEnum.identicalXY;

        /// <summary>Axis name x.</summary>
        private string axisXName = "x";

        /// <summary>Axis name y.</summary>
        private string axisYName = "y";

        /// <summary>List iitems shape.</summary>
        private List<ShapeItem> shapes = new List<ShapeItem>();

        /// <summary>Point location of the mark dot.</summary>
        private Point markDotLocation = new Point(int.MaxValue, 0);

        /// <summary>Visible Mark Dot At Mouse.</summary>
        private bool visibleMarkDotAtMouse = true;

        /// <summary>Width common line.</summary>
        private float widthCommonLine = 1f;

        /// <summary>Represents terrain points.</summary>
        private ListSpaceSrn terrain = new ListSpaceSrn();

        /// <summary>List markers.</summary>
        private List<Marker> markers = new List<Marker>();

        /// <summary>Screen view direction.</summary>
        private ViewDirection viewDirection = ViewDirection.plane;

        /// <summary>Location mouse down screen.</summary>
        private Point mouseDownLocation = new Point(0, 0);

        /// <summary>Location mouse move screen.</summary>
        private Point mouseMoveLocation = new Point(0, 0);

        /// <summary>Last location of the mouse on the screen.</summary>
        private Point lastMouseLocation = new Point(0, 0);

        /// <summary>Location of mouse down on the legend.</summary>
        private Point legendMouseDownLocation = new Point(0, 0);

        /// <summary>Represents list color.</summary>
        private List<Color> colors = new List<Color> {
            Color.FromArgb(51, 153, 255), Color.FromArgb(51, 209, 255), Color.FromArgb(0, 0, 255), Color.FromArgb(0, 0, 204),
            Color.FromArgb(56, 113, 204), Color.FromArgb(51, 102, 153), Color.FromArgb(0, 102, 153), Color.FromArgb(0, 128, 128),
            Color.FromArgb(51, 153, 51), Color.FromArgb(104, 153, 0), Color.FromArgb(104, 153, 0), Color.FromArgb(0, 102, 0),
            Color.FromArgb(157, 206, 0), Color.FromArgb(209, 204, 0), Color.FromArgb(255, 204, 0), Color.FromArgb(255, 153, 51),
            Color.FromArgb(255, 101, 0), Color.FromArgb(204, 0, 0), Color.FromArgb(204, 0, 112), Color.FromArgb(151, 0, 49),
            Color.FromArgb(153, 113, 51) };

        /// <summary>Legend content type.</summary>
        private LegendContentType legendContent = LegendContentType.Road;
        #endregion

        /// <summary>Constructors.</summary>
        public BViewRoad()
        {
            // InitializeView creates the child controls and wires the events. Only this
            // parameterless constructor then assigns the menu icons, which needs the menu items
            // that InitializeComponent has just created.
            InitializeView();
            toolStripMenuItemZoomAll.Image = (Image)Resources.Images.BViewRoad.zoom_all;
            toolStripMenuItemZoomIn.Image = (Image)Resources.Images.BViewRoad.zoom_in;
            toolStripMenuItemZoomOut.Image = (Image)Resources.Images.BViewRoad.zoom_out;
            toolStripMenuItemZoomArea.Image = (Image)Resources.Images.BViewRoad.zoom_area;
            toolStripMenuItemShowLegendAbove.Image = (Image)Resources.Images.BViewRoad.show_legend;
            toolStripMenuItemScaleProportional.Image = (Image)Resources.Images.BViewRoad.scale;
            zoomAllToolStripMenuItem.Image = (Image)Resources.Images.BViewRoad.zoom_all;
            zoomInToolStripMenuItem.Image = (Image)Resources.Images.BViewRoad.zoom_in;
            zoomOutToolStripMenuItem.Image = (Image)Resources.Images.BViewRoad.zoom_out;
            zoomAreaToolStripMenuItem.Image = (Image)Resources.Images.BViewRoad.zoom_area;
            showLegendToolStripMenuItem.Image = (Image)Resources.Images.BViewRoad.show_legend;
            scaleProportionalToolStripMenuItem.Image = (Image)Resources.Images.BViewRoad.scale;
        }

        /// <summary>Constructors.</summary>
        /// <param name="extension">Extension reference.</param>
        public BViewRoad(BExtension extension)
            : base(extension)
        {
            // The extension-aware constructor wires the same controls and events but leaves the
            // menu items without icons. FormatStation and the grid need the Extension passed here.
            InitializeView();
        }

        //================Events==================
        /// <summary>Raise Load event.</summary>
        /// <param name="e">The eArguments.</param>
        protected override void OnLoad(EventArgs e)
        {
            // Runs the base load logic before adding the extra paint handler.
            base.OnLoad(e);
            // OnPaintCore is attached after OnCanvasPaint, which InitializeView added, and
            // handlers run in subscription order. Drawing from a subclass override therefore lands
            // on top of the view's own bitmap.
            panelCanvas.Paint += new PaintEventHandler(OnPaintCore);
        }

        /// <summary>Occurs when paint the UI control BViewRoad.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The PaintEventArgs.</param>
        protected virtual void OnPaintCore(object sender, PaintEventArgs e)
        {
        }

        /// <summary>Resizes (and redraws) the view, with the new bounds.</summary>
        protected virtual void RescaleAndRefresh()
        {
            // Resets to the full extent, recomputes the cached screen points, then repaints the
            // whole control. Without a ConvCoord there is nothing to scale, so nothing happens.
            if (convCooor != null)
            {
                convCooor.ToFitLand(null, null);
                ChangeMaxMinPixel(RefreshMode.All);
                Refresh();
            }
        }

        /// <summary>Get top left land value.</summary>
        public virtual BXyz TopLeft { get { return new BXyz(Math.Min(((TemporaryXYZ)convCooor.LandMin).X, ((TemporaryXYZ)convCooor.LandMax).X), Math.Max(((TemporaryXYZ)convCooor.LandMin).Y, ((TemporaryXYZ)convCooor.LandMax).Y), Math.Min(((TemporaryXYZ)convCooor.LandMin).Z ?? 0, ((TemporaryXYZ)convCooor.LandMax).Z ?? 0)); } }

        /// <summary>Get bottom right land value.</summary>
        public virtual BXyz BottomRight { get { return new BXyz(Math.Max(((TemporaryXYZ)convCooor.LandMin).X, ((TemporaryXYZ)convCooor.LandMax).X), Math.Min(((TemporaryXYZ)convCooor.LandMin).Y, ((TemporaryXYZ)convCooor.LandMax).Y), Math.Max(((TemporaryXYZ)convCooor.LandMin).Z ?? 0, ((TemporaryXYZ)convCooor.LandMax).Z ?? 0)); } }

        /// <summary>Get the size of the canvas control.</summary>
        public virtual Size PaintSize { get { return panelCanvas.Size; } }

        /// <summary>Merge menu strip.</summary>
        /// <param name="menuStrip">Menu strip to merge.</param>
        public virtual void Merge(MenuStrip menuStrip)
        {
            // The given strip is the merge source and this control's menuStrip the target, so
            // RevertMerge on menuStrip undoes the merge.
            ToolStripManager.Merge(menuStrip, this.menuStrip);
        }

        /// <summary>Revert merge menu strip.</summary>
        public virtual void RevertMerge()
        {
            ToolStripManager.RevertMerge(menuStrip);
        }

        /// <summary>View text in menuStrip root.</summary>
        public virtual string ViewMenuStripItemText { get { return toolStripMenuItemView.Text; } }

        /// <summary>Initializes the display, with the basic values.</summary>
        private void InitializeView()
        {
            //Set properties.
            ViewDiretc = ViewDirection.plane;
            // The ViewDiretc assignment above ran while pictureBoxNorth was still null. Only the
            // direction was stored, and the axis names kept their field defaults "x" and "y".
            InitializeComponent();
            labelShapeInfo.Text = string.Empty;
            // Both check marks follow legendTop, which is still its default none at this point.
            // Both therefore start unchecked even though the designer sets them checked.
            toolStripMenuItemShowLegendAbove.Checked = (legendTop == legendType.above); showLegendToolStripMenuItem.Checked = toolStripMenuItemShowLegendAbove.Checked;
            // The cross-section box is created here rather than by the designer and added to the
            // canvas, so it floats over the drawing. ResizeControls later moves it near the
            // canvas's bottom-right corner.
            displayCrossSection = new BDisplayCrossSection();
            displayCrossSection.Location = new Point(10, 10);
            displayCrossSection.Size = new Size(200, 140);
            displayCrossSection.Visible = false;
            panelCanvas.Controls.Add(displayCrossSection);
            //==========Event Resize Panel.
            Resize += new EventHandler(OnViewResize);
            //==========Event panel canvas.
            panelCanvas.MouseMove += new MouseEventHandler(OnCanvasMouseMove);
            // All canvas interaction goes through these handlers. MouseWheel only reaches the
            // panel while it has focus, which OnCanvasMouseHover requests.
            panelCanvas.MouseDoubleClick += new MouseEventHandler(OnCanvasMouseDoubleClick);
            panelCanvas.MouseDown += new MouseEventHandler(OnCanvasMouseDown);
            panelCanvas.MouseUp += new MouseEventHandler(OnCanvasMouseUp);
            panelCanvas.MouseWheel += new MouseEventHandler(OnCanvasMouseWheel);
            panelCanvas.MouseHover += new EventHandler(OnCanvasMouseHover);
            panelCanvas.MouseLeave += new EventHandler(OnCanvasMouseLeave);
            panelCanvas.Paint += new PaintEventHandler(OnCanvasPaint);
            //==========Event panel legend.
            groupBoxLegend.Paint += new PaintEventHandler(OnLegendLeftPaint);
            //==========Event panel legend above.
            pictureBoxLegendAbove.MouseDown += new MouseEventHandler(OnLegendMouseDown);
            // The legend above can be dragged with these three handlers; dragging works only while
            // legendTop is above.
            pictureBoxLegendAbove.MouseMove += new MouseEventHandler(OnLegendMouseMove);
            pictureBoxLegendAbove.MouseUp += new MouseEventHandler(OnLegendMouseUp);
            pictureBoxLegendAbove.Paint += new PaintEventHandler(OnLegendAbovePaint);

            //==========Event BDisplayCrossSection.
            displayCrossSection.MouseDown += new MouseEventHandler(OnLegendMouseDown);
            // The cross-section box reuses the legend's mouse-down and mouse-up handlers, so both
            // share isDraggingLegend and legendMouseDownLocation; only the move handler differs.
            displayCrossSection.MouseMove += new MouseEventHandler(OnCrossSectionMouseMove);
            displayCrossSection.MouseUp += new MouseEventHandler(OnLegendMouseUp);
        }

        /// <summary>Represents the backcolor value.</summary>
        [Browsable(false)]
        public override Color BackColor
        {
            // Overridden only to carry Browsable(false); the value passes straight through to the
            // base control.
            get { return base.BackColor; }
            set { base.BackColor = value; }
        }

        /// <summary>Resize controls on the view.</summary>
        private void ResizeControls()
        {
            Color colorText = SystemColors.GrayText;
            // The coordinate labels sit 15 pixels above the bottom edge, 200 and 100 pixels from
            // the right edge.
            labelX.Location = new Point(Width - 200, Height - 15);
            labelX.ForeColor = colorText;

            labelY.Location = new Point(Width - 100, Height - 15);
            labelY.ForeColor = colorText;

            // The canvas starts below the top strip of heightTopLegend pixels. Its size depends on
            // the legend mode, and 20 pixels are kept free at the bottom for the coordinate
            // labels.
            panelCanvas.Location = new Point(widthLegend - 1, heightTopLegend + widthLegend);
            if (legendTop == legendType.none)
            {
                // The none and above modes give the canvas the same size. For an 800 by 600
                // control with widthLegend 0, the canvas is 800 by 600 - 30 - 20 = 550.
                panelCanvas.Size = new Size(Width - 2 * widthLegend, Height - heightTopLegend - 2 * widthLegend - 20);
                panelLegend.Visible = false;
                panelLegendAbove.Visible = false;
            }
            else if (legendTop == legendType.left)
            {
                // The side legend takes a fixed 160 pixel column plus two legendSpacing gaps. With
                // widthLegend 0 and an 800 pixel wide control, the canvas is 800 - 160 - 20 = 620
                // wide and the legend starts at x = 800 - 160 - 10 = 630.
                int legendWidth = 160;
                panelCanvas.Size = new Size(Width - legendWidth - 3 * widthLegend - 2 * legendSpacing, Height - heightTopLegend - 20);
                panelLegend.Visible = true;
                panelLegend.Location = new Point(Width - legendWidth - widthLegend - legendSpacing, heightTopLegend);
                panelLegend.Size = new Size(legendWidth, Height - heightTopLegend - widthLegend - 20);
                labelLandMaxX.Location = new Point(Width - 50 + 2 * widthLegend, heightTopLegend);
                panelLegendAbove.Visible = false;
            }
            else if (legendTop == legendType.above)
            {
                panelCanvas.Size = new Size(Width - 2 * widthLegend, Height - heightTopLegend - 2 * widthLegend - 20);
                panelLegend.Visible = false;
                // The above legend is a floating panel: OnLegendAbovePaint sets its size while
                // painting, and dragging sets its position.
                panelLegendAbove.Visible = true;
            }
            // The cross-section box is placed at canvas left + canvas width - 210 and canvas top +
            // canvas height - 180, which is its 200 by 140 size plus a margin. Every resize
            // re-anchors it there, replacing any position set by dragging.
            displayCrossSection.Location = new Point(panelCanvas.Location.X + panelCanvas.Width - 200 - 10, panelCanvas.Location.Y + panelCanvas.Height - 140 - 40);
            // This assignment comes after the left-mode one, so this position for labelLandMaxX
            // applies in every legend mode.
            labelLandMaxX.Location = new Point(panelCanvas.Width - 50 + 2 * widthLegend, heightTopLegend);
            // The north arrow stays at x = 50, 60 pixels above the canvas bottom.
            pictureBoxNorth.Location = new Point(50, panelCanvas.Height - 60);
        }

        /// <summary>Get station in string.</summary>
        /// <param name="convertValue">Value to convert.</param>
        /// <returns>Return 1+000.12345.</returns>
        private string FormatStation(double convertValue)
        {
            // Station text, coordinate labels and grid labels all go through the extension's unit
            // formatter, so these helpers require Extension to be set.
            string result = this.Extension.UnitsBridge.FormatStation(convertValue);
            return result;
        }

        /// <summary>Conversion length from model to paint interface.</summary>
        /// <param name="convertValue">Value to convert.</param>
        /// <returns>New value.</returns>
        private double AsDisplayStation(double convertValue)
        {
            // Delegates the conversion to the extension's units bridge.
            double resultValue = this.Extension.UnitsBridge.AsDisplayStation(convertValue);
            return resultValue;
        }

        /// <summary>Round a station value.</summary>
        /// <param name="convertValue">Value to convert.</param>
        /// <returns>New value.</returns>
        private double RoundStation(double convertValue)
        {
            // Delegates the rounding to the extension's units bridge.
            double resultValue = this.Extension.UnitsBridge.RoundStation(convertValue);
            return resultValue;
        }

        /// <summary>Visible destination road.</summary>
        [Category("ViewRoad"), Description("VisibleLegend"), DefaultValue(legendType.none)]
        public legendType VisibleLegend
        {
            get
            {
                return legendTop;
            }
            set
            {
                // Both check marks reflect only the above position, so choosing left leaves them
                // unchecked. ResizeControls applies the new layout at once.
                legendTop = value;
                toolStripMenuItemShowLegendAbove.Checked = (legendTop == legendType.above);
                showLegendToolStripMenuItem.Checked = (legendTop == legendType.above);
                ResizeControls();
            }
        }

        /// <summary>Legend content.</summary>
        [Category("ViewRoad"), Description("LegendContent"), DefaultValue(LegendContentType.Road)]
        public LegendContentType LegendContent
        {
            get
            {
                return legendContent;
            }

            set
            {
                // The value is only stored; nothing here invalidates, so the legend shows the new
                // content on its next paint.
                legendContent = value;
            }
        }

        /// <summary>Visible cross section display.</summary>
        public bool VisibleDisplayCrossSection
        {
            // Write-only. The flag also enables dragging of the box in OnLegendMouseDown and
            // OnCrossSectionMouseMove.
            set { visibleDisplayCrossSection = value; displayCrossSection.Visible = value; }
        }

        /// <summary>Visible cross section display.</summary>
        [Category("ViewRoad"), DefaultValue(false), Description("VisibleMenuDisplayCrossSection")]
        public bool VisibleMenuDisplayCrossSection
        {
            get { return visibleMenuDisplayCrossSection; }
            // Showing the menu items also shows the box itself, through
            // VisibleDisplayCrossSection.
            set { visibleMenuDisplayCrossSection = value; toolStripMenuItemCrossSection.Visible = value; crossSectionToolStripMenuItem.Visible = value; VisibleDisplayCrossSection = value; }
        }

        /// <summary>Visible grid.</summary>
        [Category("ViewRoad"), DefaultValue(GridType.points), Description("VisibleGrid")]
        public GridType VisibleGrid
        {
            get { return gridType; }
            // DrawGrid reads the grid type on every paint; the setter does not repaint.
            set { gridType = value; }
        }

        //==========ConvertView============

        /// <summary>Change type scale X and Y.</summary>
        [Category("ViewRoad"), DefaultValue(ConvCoord.ScaleTypeEnum.identicalXY), Description("ScaleXYProportion")]
        public ConvCoord.ScaleTypeEnum ScaleXYProportion
        {
            get { return scaleType; }
            set
            {
                // When non-proportional scaling is chosen while the menu item is hidden, the item
                // and its context copy are made visible. With a ConvCoord, its ScaleType setter
                // then refits the full extent, and the cached screen points are recomputed before
                // the repaint.
                scaleType = value;
                toolStripMenuItemScaleProportional.Checked = (scaleType == ConvCoord.ScaleTypeEnum.identicalXY);
                if (!toolStripMenuItemScaleProportional.Checked && !toolStripMenuItemScaleProportional.Visible)
                {
                    toolStripMenuItemScaleProportional.Visible = true;
                    scaleProportionalToolStripMenuItem.Visible = true;
                }
                if (convCooor != null)
                {
                    convCooor.ScaleType = scaleType;
                    ChangeMaxMinPixel(RefreshMode.All);
                    panelCanvas.Invalidate();
                }
                // The context menu copy mirrors the main menu item.
                scaleProportionalToolStripMenuItem.Checked = toolStripMenuItemScaleProportional.Checked;
            }
        }

        /// <summary>Set width shape line.</summary>
        public float WidthCommonLine
        {
            // Zero falls back to 1. This width multiplies the line pens: a shape WidthLine of 3
            // with a common width of 2 draws 6 pixels.
            set { widthCommonLine = (value == 0) ? 1 : value; }
        }

        /// <summary>Connect line.</summary>
        [Category("ViewRoad"), DefaultValue(false), Description("ConnectLine")]
        public bool ConnectLine
        {
            get { return connectLine; }
            // Read by DrawShape on each paint; with it on, consecutive Line shapes of equal Order
            // are joined end to start.
            set { connectLine = value; }
        }

        /// <summary>Color station alignment.</summary>
        [Category("ViewRoad"), DefaultValue(false), Description("StationIsGray")]
        public bool StationIsGray
        {
            get { return stationIsGray; }
            // Read only by ApplyDefaultColors, so it affects Stations shapes with id -1 at the
            // next Set* call.
            set { stationIsGray = value; }
        }

        /// <summary>Visible terrain.</summary>
        public bool VisibleTerrain
        {
            // Read by ConvDataToViewGraph, for a terrain-only extent, and by DrawContent. Nothing
            // is refitted or repainted here.
            set { visibleTerrain = value; }
        }

        /// <summary>Visible rectangle terrain.</summary>
        public bool VisibleRectTerrain
        {
            // Repaints only when a rectangle exists. The extent is not refitted here, so the
            // rectangle takes part in the fit only at the next ConvDataToViewGraph.
            set { visibleRectTerrain = value; if (terrainRectangle != null) panelCanvas.Invalidate(); }
        }

        /// <summary>Visible picture north.</summary>
        public bool VisiblePictureNorth
        {
            // ViewDiretc also sets this visibility, so whichever is set last wins.
            set { pictureBoxNorth.Visible = value; }
        }

        /// <summary>Get or set view direction road.</summary>
        [Category("ViewRoad"), DefaultValue(ViewDirection.plane), Description("ViewDiretc")]
        public ViewDirection ViewDiretc
        {
            get
            {
                return viewDirection;
            }

            set
            {
                // Elevation hides the north arrow and names the axes with the localised station
                // name and Z; plan uses X and Y. Shapes are not converted here, because each
                // Create* method takes its own direction argument.
                viewDirection = value;
                if (pictureBoxNorth != null)
                {
                    if (viewDirection == ViewDirection.elevation)
                    {
                        pictureBoxNorth.Visible = false;
                        axisXName = Resources.Strings.BViewRoad.ViewRoadAxisXName;
                        axisYName = "Z";
                    }
                    else
                    {
                        pictureBoxNorth.Visible = true;
                        axisXName = "X";
                        axisYName = "Y";
                    }
                }
            }
        }
        //================Events==================

        /// <summary>Lost focus on the UI control and notify the CanvasControl.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The EventArgs.</param>
        private void OnCanvasMouseLeave(object sender, EventArgs e)
        {
            if (!DesignMode)
            {
                // Reset focus so that the mouse scroll is captured by the panel and not by opened sub-menus.
                menuStrip.Focus();
                // Once the mouse leaves, the coordinate labels go back to the bare axis names.
                labelX.Text = axisXName; labelY.Text = axisYName;
            }
        }

        /// <summary>Gained focus in the UI control and notify the CanvasControl.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The EventArgs.</param>
        private void OnCanvasMouseHover(object sender, EventArgs e)
        {
            if (!DesignMode)
            {
                Panel panel = sender as Panel;
                if (panel != null)
                {
                    // Focusing the panel on hover is what lets it receive MouseWheel events.
                    panel.Focus();
                }
            }
        }

        /// <summary>Capture the value in the pointer system down.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The MouseEventArgs.</param>
        private void OnCanvasMouseDown(object sender, MouseEventArgs e)
        {
            // Only the first press of a click sequence counts, so the second press of a
            // double-click starts no new pan or zone. The double-click itself is handled by
            // OnCanvasMouseDoubleClick.
            if (!DesignMode && e.Clicks == 1)
            {
                // The hover label is hidden while a button is held; OnCanvasMouseUp shows it
                // again.
                labelShapeInfo.Visible = false;
                if (e.Button == MouseButtons.Middle)
                {
                    // The middle button starts a pan: the press point becomes the pan anchor, and
                    // any zone selection is cancelled.
                    mouseDownLocation = e.Location;
                    isSelectingZone = false;
                    panelCanvas.Cursor = Cursors.NoMove2D;
                    return;
                }
                if (e.Button == MouseButtons.Left)
                {
                    // The left button starts a zone selection. All three points start equal, so
                    // the first move draws from the press point.
                    mouseDownLocation = e.Location;
                    mouseMoveLocation = e.Location;
                    previousMouseLocation = e.Location; isSelectingZone = true;
                    panelCanvas.Cursor = Cursors.Cross;
                }
            }
        }

        /// <summary>Value from spaceXyzA from spaceXyzB.</summary>
        /// <param name="spaceXyzA">PointLand A.</param>
        /// <param name="spaceXyzB">PointLand B.</param>
        /// <returns>Spacexyz of A from B.</returns>
        private RoadDataModel.Common.SpaceXYZ Subtract(RoadDataModel.Common.SpaceXYZ spaceXyzA, RoadDataModel.Common.SpaceXYZ spaceXyzB)
        {
            // Z is nullable, and lifted subtraction gives null when either side has no Z.
            double? zA = ((TemporaryXYZ)spaceXyzA).Z;
            double? zB = ((TemporaryXYZ)spaceXyzB).Z;
            return new RoadDataModel.Common.SpaceXYZ(((TemporaryXYZ)spaceXyzA).X - ((TemporaryXYZ)spaceXyzB).X, ((TemporaryXYZ)spaceXyzA).Y - ((TemporaryXYZ)spaceXyzB).Y, zA - zB);
        }

        /// <summary>Event mouse move on the screen.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The MouseEventArgs.</param>
        private void OnCanvasMouseMove(object sender, MouseEventArgs e)
        {
            if (!DesignMode)
            {
                // During a zone drag, only the band covering the old and new rectangles is
                // invalidated. One pixel is added to its width and height so the right and bottom
                // edges of the dashed border are included.
                if (isSelectingZone && e.Button == MouseButtons.Left)
                {
                    isZoneMoving = true;
                    // The previous move point is kept so that the union rectangle also erases
                    // where the border used to be.
                    previousMouseLocation = new Point(mouseMoveLocation.X, mouseMoveLocation.Y);
                    mouseMoveLocation = e.Location;
                    Rectangle _invalidate = GetZoneRectangle(mouseDownLocation, previousMouseLocation, mouseMoveLocation);
                    _invalidate.Width += 1;
                    _invalidate.Height += 1;
                    panelCanvas.Invalidate(_invalidate);
                    return;
                }
                if (e.Button == MouseButtons.Middle && convCooor != null)
                {
                    // Pan: the mouse movement since the anchor is converted to land, and the
                    // window moves by the opposite amount so the drawing follows the cursor. At
                    // scale 2, dragging 20 pixels right gives a land delta of +10 on X and shifts
                    // the window by -10.
                    RoadDataModel.Common.SpaceXYZ previousLand = convCooor.ConvertToLandXyz(mouseDownLocation);
                    RoadDataModel.Common.SpaceXYZ newLand = convCooor.ConvertToLandXyz(e.Location);
                    RoadDataModel.Common.SpaceXYZ subLand = Subtract(newLand, previousLand);
                    // ToFitLand receives new corner objects; in identicalXY mode it may also pad
                    // one axis to keep the canvas aspect.
                    convCooor.ToFitLand(Subtract(convCooor.LandMin, subLand), Subtract(convCooor.LandMax, subLand));
                    // Moving the anchor to the current point makes each event pan only by its own
                    // step instead of the total drag.
                    mouseDownLocation = e.Location;
                    ChangeMaxMinPixel(RefreshMode.All);
                    panelCanvas.Refresh();
                    return;
                }
                // Hover work runs only when the position has really changed, since MouseMove can
                // be raised without movement.
                if (lastMouseLocation != e.Location)
                {
                    lastMouseLocation = e.Location;
                    if (convCooor != null)
                    {
                        RoadDataModel.Common.SpaceXYZ mouseLand = convCooor.ConvertToLandXyz(e.Location);
                        // The labels show the land coordinates under the cursor, formatted as
                        // stations by the unit formatter.
                        labelX.Text = axisXName + "= " + FormatStation(((TemporaryXYZ)mouseLand).X);
                        labelY.Text = axisYName + "= " + FormatStation(((TemporaryXYZ)mouseLand).Y);
                    }
                    if (shapes != null && shapes.Count > 0)
                    {
                        // Hit-testing uses each Line shape's GraphicsPath from the last DrawShape.
                        // Highlight changes are drawn straight onto the panel's Graphics for an
                        // immediate response; the full invalidate at the end then repaints
                        // properly through the bitmap.
                        GraphicsPath path = null;
                        Pen pencolorRed = new Pen(Color.Red, widthCommonLine);
                        Graphics g = panelCanvas.CreateGraphics();
                        Pen pencolorRed9 = new Pen(Color.Red, 9);
                        bool isFindPoint = false, isFindPointX = false;
                        int findIndex = -1;
                        int mouseX = e.X;
                        int mouseY = e.Y;
                        int idex = -1;

                        labelShapeInfo.Visible = false;
                        foreach (ShapeItem idem in shapes)
                        {
                            idex++;
                            bool flag = false;
                            if (idem.Points != null)
                            {
                                // A shape is tested only when at least one of its cached screen
                                // points lies strictly inside the canvas.
                                foreach (PointF screenPoint in idem.Points)
                                {
                                    if (screenPoint.X > 0 && screenPoint.X < panelCanvas.Width & screenPoint.Y > 0 && screenPoint.Y < panelCanvas.Height)
                                    {
                                        flag = true;
                                        break;
                                    }
                                }
                            }
                            if (flag)
                            {
                                path = idem.Path;
                                if (path != null && idem.ShapeType == ShapeItem.ItemType.Line)
                                {
                                    // Selected overlays are hit-tested with their own wide pen.
                                    // Other lines use a 9 pixel pen as tolerance, so the cursor
                                    // must be within about 4.5 pixels of the line.
                                    Pen pen = new Pen(idem.ColorItem, widthCommonLine * idem.WidthLine);
                                    if (idem.Selected > 0)
                                    {
                                        isFindPointX = path.IsOutlineVisible(mouseX, mouseY, pen);
                                    }
                                    else
                                    {
                                        isFindPointX = path.IsOutlineVisible(mouseX, mouseY, pencolorRed9);
                                    }
                                    // The first hit in list order wins, and the search stops
                                    // there.
                                    if (isFindPointX)
                                    {
                                        findIndex = idex;
                                        break;
                                    }
                                    pen.Dispose();
                                }
                            }
                        }
                        // Second pass: any other shape still marked highlighted is un-highlighted
                        // and, unless it is selected, redrawn over the red in its own colour.
                        idex = -1;
                        foreach (ShapeItem idem in shapes)
                        {
                            idex++;
                            if (idem.Highlighted == true && idex != findIndex)
                            {
                                idem.Highlighted = false;
                                if (idem.Selected < 1)
                                {
                                    Pen penColor = new Pen(idem.ColorItem, widthCommonLine * idem.WidthLine);
                                    path = idem.Path;
                                    if (path != null && idem.ShapeType == ShapeItem.ItemType.Line)
                                    {
                                        g.DrawPath(penColor, path);
                                        isFindPoint = true;
                                    }
                                    penColor.Dispose();
                                }
                            }
                        }
                        // Nothing is under the cursor: the label is cleared, and the previous mark
                        // dot is erased by invalidating its 7 by 7 box and setting the
                        // int.MaxValue marker for "no dot".
                        if (findIndex == -1)
                        {
                            labelShapeInfo.Text = string.Empty;
                            if (visibleMarkDotAtMouse)
                            {
                                if (markDotLocation.X != int.MaxValue)
                                {
                                    Rectangle invalidate = new Rectangle(markDotLocation.X - 3, markDotLocation.Y - 3, 7, 7);
                                    panelCanvas.Invalidate(invalidate);
                                    markDotLocation.X = int.MaxValue;
                                }
                            }
                        }
                        else
                        {
                            // The label is placed 2 pixels above the cursor.
                            labelShapeInfo.Location = new Point(e.X, e.Y - 2);
                            ShapeItem item = shapes[findIndex];
                            // Name and red outline are set only when the shape becomes
                            // highlighted, not on every move over it.
                            if (item.Highlighted == false)
                            {
                                item.Highlighted = true;
                                if (item.VisibleText == true)
                                {
                                    string shapeName = item.AlignementName;
                                    // Empty names fall back to the localised no-name text.
                                    shapeName = (shapeName != null && shapeName != string.Empty) ? shapeName : Resources.Strings.BViewRoad.ViewRoadNonName;
                                    labelShapeInfo.Text = shapeName;
                                }
                                else
                                {
                                    labelShapeInfo.Text = string.Empty;
                                }
                                path = item.Path;
                                if ((item.Selected < 1) && path != null && item.ShapeType == ShapeItem.ItemType.Line)
                                {
                                    g.DrawPath(pencolorRed, path);
                                    isFindPoint = true;
                                }
                            }
                            if (visibleMarkDotAtMouse)
                            {
                                ShapeItem idemFind = shapes[findIndex];
                                PointF[] points = idemFind.Points;
                                if ((points != null) && (points.Length > 0))
                                {
                                    // Finds the cached screen point nearest the cursor by straight
                                    // distance. Because of the cursor check inside the loop, a
                                    // cursor outside the canvas finds nothing, and the dot is then
                                    // hidden.
                                    int index = 0;
                                    double distanceBetter = int.MaxValue;
                                    for (int i = 0; i < points.Length; i++)
                                    {
                                        if (e.X > 0 && e.Y > 0 && e.X < panelCanvas.Width && e.Y < panelCanvas.Height)
                                        {
                                            double distance = PointDistance.Distance(e.Location, points[i]);
                                            if (distanceBetter > distance)
                                            {
                                                index = i;
                                                distanceBetter = distance;
                                            }
                                        }
                                    }
                                    // The old dot's box is invalidated first; when there was no
                                    // dot, the box stays at (0, 0).
                                    Rectangle invalidate = new Rectangle();
                                    invalidate.Width = 7;
                                    invalidate.Height = 7;
                                    if (markDotLocation.X != int.MaxValue)
                                    {
                                        invalidate.X = markDotLocation.X - 3;
                                        invalidate.Y = markDotLocation.Y - 3;
                                    }
                                    panelCanvas.Invalidate(invalidate);
                                    if (distanceBetter != int.MaxValue)
                                    {
                                        // The dot snaps to the nearest vertex, not to the nearest
                                        // spot on the line.
                                        markDotLocation = new Point((int)points[index].X, (int)points[index].Y);
                                        invalidate.X = markDotLocation.X - 3;
                                        invalidate.Y = markDotLocation.Y - 3;
                                        panelCanvas.Invalidate(invalidate);

                                        // Only unselected plan shapes show the length at that
                                        // vertex. LandXyz and Points have the same count because
                                        // ChangeMaxMinPixel builds Points one to one from LandXyz.
                                        if (idemFind.Selected < 1 && idemFind.ShapeVisibility == ShapeItem.ItemView.Plane)
                                        {
                                            string name = idemFind.AlignementName;
                                            name = (name != null && name != string.Empty) ? name : Resources.Strings.BViewRoad.ViewRoadNonName;
                                            // The land point's Length is shown through the station
                                            // formatter.
                                            double length = idemFind.LandXyz[index].Length;
                                            labelShapeInfo.Text = name + ", " + Resources.Strings.BViewRoad.ViewRoadLength + ": " + FormatStation(length);
                                        }
                                    }
                                    else
                                    {
                                        markDotLocation.X = int.MaxValue;
                                    }
                                }
                            }
                        }
                        if (isFindPoint)//If the color of the shape is shown, then Refresh, otherwise there is flickering.
                        {
                            panelCanvas.Invalidate();
                        }
                        pencolorRed.Dispose();
                        g.Dispose();
                        pencolorRed9.Dispose();
                    }
                    // The label is shown again after every real move, even when its text is empty.
                    labelShapeInfo.Visible = true;
                }
            }
        }

        /// <summary>Updates the coordinates with the appropriate screen positions and refreshes the screen.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The MouseEventArgs.</param>
        private void OnCanvasMouseUp(object sender, MouseEventArgs e)
        {
            if (!DesignMode)
            {
                labelShapeInfo.Visible = true;
                // The cursor is reset on every button release, which ends the pan or zone look.
                panelCanvas.Cursor = Cursors.Default;
                // The zone zooms only when the drag moved on both axes.
                if (isSelectingZone && e.Button == MouseButtons.Left && mouseDownLocation.X != mouseMoveLocation.X && mouseDownLocation.Y != mouseMoveLocation.Y)
                {
                    isSelectingZone = false;
                    isZoneMoving = false;
                    if (convCooor == null)
                    {
                        return;
                    }
                    //========Conver point land correct.
                    PointF pointLeftBottom = new PointF(), pointRightTop = new PointF();
                    // Screen Y grows downward, so the land minimum corner is the screen point with
                    // the smaller X and the larger Y. Dragging from (50, 20) to (10, 80) gives
                    // bottom-left (10, 80) and top-right (50, 20).
                    pointLeftBottom.X = Math.Min(mouseDownLocation.X, mouseMoveLocation.X);
                    pointLeftBottom.Y = Math.Max(mouseDownLocation.Y, mouseMoveLocation.Y);
                    pointRightTop.X = Math.Max(mouseDownLocation.X, mouseMoveLocation.X);
                    pointRightTop.Y = Math.Min(mouseDownLocation.Y, mouseMoveLocation.Y);
                    //==========================
                    RoadDataModel.Common.SpaceXYZ minLand = convCooor.ConvertToLandXyz(pointLeftBottom);
                    RoadDataModel.Common.SpaceXYZ maxLand = convCooor.ConvertToLandXyz(pointRightTop);
                    // The dragged zone becomes the window. In identicalXY mode ToFitLand pads one
                    // axis, so more than the dragged area can show.
                    convCooor.ToFitLand(minLand, maxLand);
                    ChangeMaxMinPixel(RefreshMode.All);
                    panelCanvas.Refresh();
                }
            }
        }

        /// <summary>Change Max/Min region in mouse wheel scroll.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The MouseEventArgs.</param>
        private void OnCanvasMouseWheel(object sender, MouseEventArgs e)
        {
            // The view must exist; a zero delta does nothing.
            if (!DesignMode && convCooor != null)
            {
                if (e.Delta != 0)
                {
                    // Each wheel event scales the window by 1.9: a negative delta shows 1.9 times
                    // more land, a positive one 1 / 1.9 as much. Only the sign of the delta
                    // matters, not its size.
                    double distance = 1.9, disCumul = 1;
                    if (e.Delta < 0)
                    {
                        disCumul = distance;
                    }
                    else if (e.Delta > 0)
                    {
                        disCumul = 1 / distance;
                    }

                    // The corners are chosen so the land point under the cursor stays put. Canvas
                    // 400 by 200, cursor at (100, 50), zooming out: min X = 100 * (1 - 1.9) = -90
                    // and max X = 300 * 1.9 + 100 = 670, a span of 760 pixels in which the cursor
                    // is still a quarter from the left. On Y the bottom is the minimum: 150 * 1.9
                    // + 50 = 335 and 50 * (1 - 1.9) = -45.
                    RoadDataModel.Common.SpaceXYZ minLand = convCooor.ConvertToLandXyz(new PointF((float)(e.X * (1 - disCumul)), (float)((panelCanvas.Height - e.Y) * disCumul + e.Y)));
                    RoadDataModel.Common.SpaceXYZ maxLand = convCooor.ConvertToLandXyz(new PointF((float)((panelCanvas.Width - e.X) * disCumul + e.X), (float)(e.Y * (1 - disCumul))));
                    convCooor.ToFitLand(minLand, maxLand);
                    ChangeMaxMinPixel(RefreshMode.All);
                    ((Panel)sender).Refresh();
                }
            }
        }

        /// <summary>Return the initial region.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The MouseEventArgs.</param>
        private void OnCanvasMouseDoubleClick(object sender, MouseEventArgs e)
        {
            // A left double-click returns to the whole padded extent, like zoom all, and refreshes
            // the full control.
            if (!DesignMode && convCooor != null && e.Button == MouseButtons.Left)
            {
                convCooor.ToFitLand(null, null);
                ChangeMaxMinPixel(RefreshMode.All);
                Refresh();
            }
        }

        /// <summary>Capture the value of the position where the pointer clicked.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The parameter Location of the event values the local pointer is used to capture.</param>
        private void OnLegendMouseDown(object sender, MouseEventArgs e)
        {
            if (!DesignMode)
            {
                // Dragging is armed for the above legend or for the visible cross-section box,
                // whichever sent the event. The press point is in the sender's own coordinates.
                if (legendTop == legendType.above || visibleDisplayCrossSection)
                {
                    legendMouseDownLocation = e.Location;
                    isDraggingLegend = true;
                    panelLegendAbove.Focus();
                }
            }
        }

        /// <summary>Move the legend above with the pointer.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The parameter is being used to capture the local pointer EventLocation.</param>
        private void OnLegendMouseMove(object sender, MouseEventArgs e)
        {
            if (!DesignMode)
            {
                if ((legendTop == legendType.above) && isDraggingLegend)
                {
                    Point newLocation = panelLegendAbove.Location;
                    // The legend moves by the cursor's offset from the press point: legend at
                    // (100, 50), pressed at (10, 10), cursor now at (30, 5) gives (120, 45).
                    int locX = newLocation.X - legendMouseDownLocation.X + e.X, locY = newLocation.Y - legendMouseDownLocation.Y + e.Y;

                    // The new position is clamped to 0..canvas width - 80 and 0..canvas height -
                    // 60.
                    if (locX < 0)
                    {
                        locX = 0;
                    }
                    else if (locX > panelCanvas.Width - 80)
                    {
                        locX = panelCanvas.Width - 80;
                    }

                    if (locY < 0)
                    {
                        locY = 0;
                    }
                    else if (locY > panelCanvas.Height - 60)
                    {
                        locY = panelCanvas.Height - 60;
                    }
                    panelLegendAbove.Location = new Point(locX, locY);
                }
            }
        }

        /// <summary>Move the cross section display with the pointer.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The parameter is being used to capture the local pointer EventLocation.</param>
        private void OnCrossSectionMouseMove(object sender, MouseEventArgs e)
        {
            if (!DesignMode)
            {
                // Same drag rule and limits as the above legend, applied to the cross-section box
                // while it is visible.
                if (visibleDisplayCrossSection && isDraggingLegend)
                {
                    Point newLocation = displayCrossSection.Location;
                    int locX = newLocation.X - legendMouseDownLocation.X + e.X, locY = newLocation.Y - legendMouseDownLocation.Y + e.Y;

                    if (locX < 0)
                    {
                        locX = 0;
                    }
                    else if (locX > panelCanvas.Width - 80)
                    {
                        locX = panelCanvas.Width - 80;
                    }

                    if (locY < 0)
                    {
                        locY = 0;
                    }
                    else if (locY > panelCanvas.Height - 60)
                    {
                        locY = panelCanvas.Height - 60;
                    }
                    displayCrossSection.Location = new Point(locX, locY);
                }
            }
        }

        /// <summary>Mouse up region.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">MouseEventArgs.</param>
        private void OnLegendMouseUp(object sender, MouseEventArgs e)
        {
            if (!DesignMode)
            {
                // Ends dragging for both the legend and the cross-section box, which share this
                // flag.
                isDraggingLegend = false;
            }
        }

        //=========MenuZoom=======
        /// <summary>Zoom in item click.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnZoomInClick(object sender, EventArgs e)
        {
            // Zoom in and zoom out both use factor 1.2, a change of 20 percent of the visible span
            // on each side (see Zoom).
            Zoom(1.2, ZoomType.In);
        }

        /// <summary>Zoom out item click.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnZoomOutClick(object sender, EventArgs e)
        {
            Zoom(1.2, ZoomType.Out);
        }

        /// <summary>Zoom all region.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnZoomAllClick(object sender, EventArgs e)
        {
            if (convCooor != null)
            {
                // Zoom all: refit to the padded full extent and recompute the screen points before
                // the repaint.
                convCooor.ToFitLand(null, null);
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Refresh();
            }
        }

        /// <summary>Check or uncheck menu item.</summary>
        /// <param name="b">Boolean value.</param>
        private void SetScaleProportional(bool b)
        {
            // Keeps both menu items and the field in step. ConvCoord.ScaleType then refits the
            // full extent, and the screen points are recomputed.
            toolStripMenuItemScaleProportional.Checked = b;
            scaleProportionalToolStripMenuItem.Checked = b;
            scaleType = b ? ConvCoord.ScaleTypeEnum.identicalXY : ConvCoord.ScaleTypeEnum.differentXY;
            if (convCooor != null)
            {
                convCooor.ScaleType = scaleType;
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Invalidate();
            }
        }

        /// <summary>Scal proportion.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnScaleProportionalMenuClick(object sender, EventArgs e)
        {
            // CheckOnClick has already toggled the item when Click fires, so its new state is
            // passed on.
            SetScaleProportional(toolStripMenuItemScaleProportional.Checked);
        }

        /// <summary>Scal proportion.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnScaleProportionalContextClick(object sender, EventArgs e)
        {
            SetScaleProportional(scaleProportionalToolStripMenuItem.Checked);
        }

        /// <summary>Check or uncheck menu item.</summary>
        /// <param name="b">Boolean value.</param>
        private void SetShowLegend(bool b)
        {
            toolStripMenuItemShowLegendAbove.Checked = b;
            showLegendToolStripMenuItem.Checked = b;
            // The menus toggle only between above and none; the left position can be chosen only
            // through VisibleLegend.
            if (b)
            {
                legendTop = legendType.above;
            }
            else if (!b)
            {
                legendTop = legendType.none;
            }
            ResizeControls();
        }

        /// <summary>Show legend.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">Event args.</param>
        private void OnShowLegendClick(object sender, EventArgs e)
        {
            // The context strip itself is also wired to this handler, but it is not a
            // ToolStripMenuItem, so such calls do nothing.
            ToolStripMenuItem mnu = sender as ToolStripMenuItem;
            if (mnu != null)
            {
                bool isChecked = mnu.Checked;
                SetShowLegend(isChecked);
            }
        }
        //=========Event=============

        /// <summary>Event resize control BViewRoad.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">eventargs.</param>
        private void OnViewResize(object sender, EventArgs e)
        {
            // The controls are laid out first so that the canvas size is current before the
            // ConvCoord adopts it.
            ResizeControls();
            if (convCooor != null)
            {
                // The canvas size becomes the new viewMax. ToFitLand(null, null) right after
                // replaces the window with the full extent, so a resize always shows everything.
                convCooor.ChangeViewMaxInPixel((Point)panelCanvas.Size);
                convCooor.ToFitLand(null, null);
            }
            // Screen points are recomputed even without a ConvCoord; ChangeMaxMinPixel then only
            // hides the mark dot.
            ChangeMaxMinPixel(RefreshMode.All);
            panelCanvas.Invalidate();
        }
        //=========Methods=============

        /// <summary>Select rectangle to display when the mouse is down.</summary>
        /// <param name="a">0 Upper left corner.</param>
        /// <param name="e">1 Lower right corner.</param>
        /// <param name="p">2 mouse position.</param>
        /// <returns>Invalidate region.</returns>
        private Rectangle GetZoneRectangle(Point a, Point e, Point? p)
        {
            // 2.Look up the smallest value on x, y.
            Point _A1 = new Point(), _A2 = new Point();
            // Returns the bounding rectangle of two or three points. a = (10, 40), e = (50, 20)
            // and p = (60, 30) give x 10..60 and y 20..40, i.e. Rectangle(10, 20, 50, 20). Width
            // and height exclude the far edge, which is why the caller adds one pixel.
            Point _A = new Point();
            _A1.X = Math.Min(a.X, e.X);
            _A1.Y = Math.Min(a.Y, e.Y);
            _A2.X = Math.Max(a.X, e.X);
            _A2.Y = Math.Max(a.Y, e.Y);

            if (p == null)
            {
                //  3.Creates a rectangle from location and size given as parameters.
                return new Rectangle(_A1.X, _A1.Y, _A2.X - _A1.X, _A2.Y - _A1.Y);
            }

            // The optional third point widens the box so that the area of the previous rectangle
            // is also covered.
            _A = p.Value;
            _A1.X = Math.Min(_A1.X, _A.X);
            _A1.Y = Math.Min(_A1.Y, _A.Y);
            _A2.X = Math.Max(_A2.X, _A.X);
            _A2.Y = Math.Max(_A2.Y, _A.Y);

            //  3.Creates a rectangle from location and size given as parameters.
            return new Rectangle(_A1.X, _A1.Y, _A2.X - _A1.X, _A2.Y - _A1.Y);
        }

        /// <summary>Zoom in or zoom out.</summary>
        /// <param name="a">Value scale.</param>
        /// <param name="zooming">Type of zooming.</param>
        private void Zoom(double a, ZoomType zooming)
        {
            if (convCooor != null)
            {
                // The corners are read as plain numbers so that the new corners are fresh objects.
                // ToFitLand keeps them as the window, may pad one axis to the canvas aspect, and
                // refuses the change on an axis whose scale would leave 0.005..1000.
                double landMinX = ((TemporaryXYZ)convCooor.LandMin).X;
                double landMinY = ((TemporaryXYZ)convCooor.LandMin).Y;
                double landMaxX = ((TemporaryXYZ)convCooor.LandMax).X;
                double landMaxY = ((TemporaryXYZ)convCooor.LandMax).Y;
                // The step is (1 - a) times the displayed width, which is negative for
                // a > 1. For land 0..100 and a = 1.2 the step is -20: zoom in gives 20..80 and
                // zoom out gives -20..120.
                double incrementX = (landMaxX - landMinX) * (1 - a);
                double incrementY = (landMaxY - landMinY) * (1 - a);
                RoadDataModel.Common.SpaceXYZ spaceMin = new RoadDataModel.Common.SpaceXYZ();
                RoadDataModel.Common.SpaceXYZ spaceMax = new RoadDataModel.Common.SpaceXYZ();
                if (zooming == ZoomType.Out)
                {
                    // Z is set to 1 on the new corners; only X and Y matter for the view.
                    spaceMin = new RoadDataModel.Common.SpaceXYZ(landMinX + incrementX, landMinY + incrementY, 1);
                    spaceMax = new RoadDataModel.Common.SpaceXYZ(landMaxX - incrementX, landMaxY - incrementY, 1);
                }
                else if (zooming == ZoomType.In)
                {
                    spaceMin = new RoadDataModel.Common.SpaceXYZ(landMinX - incrementX, landMinY - incrementY, 1);
                    spaceMax = new RoadDataModel.Common.SpaceXYZ(landMaxX + incrementX, landMaxY + incrementY, 1);
                }
                convCooor.ToFitLand(spaceMin, spaceMax);
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Refresh();
            }
        }

        /// <summary>Cheack value is NaN.</summary>
        /// <param name="listSpaceXyz">Represents the point land.</param>
        /// <returns>False if a point is null or contains NaN.</returns>
        private bool IsValid(List<RoadDataModel.Common.SpaceXYZ> listSpaceXyz)
        {
            // Stops at the first null point or NaN coordinate and returns false. A missing Z
            // counts as 0, and an empty list is valid.
            foreach (RoadDataModel.Common.SpaceXYZ spaceXyz in listSpaceXyz)
            {
                if (spaceXyz != null &&
                    !double.IsNaN(((TemporaryXYZ)spaceXyz).X) && !double.IsNaN(((TemporaryXYZ)spaceXyz).Y) &&
                    !double.IsNaN(((TemporaryXYZ)spaceXyz).Z ?? 0))
                {
                    continue;
                }
                return false;
            }
            return true;
        }

        /// <summary>Cheack value is NaN.</summary>
        /// <param name="listSpacesXyz">Represents the list point land.</param>
        /// <returns>False if a point is null or contains NaN.</returns>
        private bool IsValid(List<List<RoadDataModel.Common.SpaceXYZ>> listSpacesXyz)
        {
            // Same check across nested lists; empty outer or inner lists are valid.
            foreach (List<RoadDataModel.Common.SpaceXYZ> listSpaceXyz in listSpacesXyz)
            {
                foreach (RoadDataModel.Common.SpaceXYZ spaceXyz in listSpaceXyz)
                {
                    if (spaceXyz != null &&
                        !double.IsNaN(((TemporaryXYZ)spaceXyz).X) && !double.IsNaN(((TemporaryXYZ)spaceXyz).Y) &&
                        !double.IsNaN(((TemporaryXYZ)spaceXyz).Z ?? 0))
                    {
                        continue;
                    }
                    return false;
                }
            }
            return true;
        }

        /// <summary>Represents the point maybe is null.</summary>
        /// <param name="spaceXyz">Represents the point land</param>
        /// <returns>False if the point is null or contains NaN.</returns>
        private bool IsValid(RoadDataModel.Common.SpaceXYZ spaceXyz)
        {
            // Single-point form of the same check.
            if (spaceXyz != null &&
                !double.IsNaN(((TemporaryXYZ)spaceXyz).X) && !double.IsNaN(((TemporaryXYZ)spaceXyz).Y) &&
                !double.IsNaN(((TemporaryXYZ)spaceXyz).Z ?? 0))
            {
                return true;
            }
            return false;
        }

        /// <summary>Create road in display.</summary>
        private void CreateRoads()
        {
            // For every alignment of every road, two shapes are added: the main alignment line,
            // and a Stations shape holding one point per cross section found on the alignment.
            // Road and alignment indexes serve as ids and pick the colour, and unnamed entries get
            // the no-name text plus their index. roads must be set before this is called.
            if (roads.Count > 0)
            {
                ShapeItem item;
                double dStation;
                int indexRoad = 0;
                foreach (RoadDataModel.Road.RoadDefinition road in roads)
                {
                    int idAlignment = 0;
                    foreach (RoadDataModel.Road.Alignment idem in roads[indexRoad].Alignments)
                    {
                        //======Create shape of land.
                        string roadName = road.Name == null || road.Name == "" ? Resources.Strings.BViewRoad.ViewRoadNonName + indexRoad : road.Name;
                        // Alignment names fall back to the no-name text plus the alignment index,
                        // so several unnamed alignments stay distinguishable.
                        string alignName = idem.Name == null || idem.Name == "" ? Resources.Strings.BViewRoad.ViewRoadNonName + idAlignment : idem.Name;
                        item = new ShapeItem(indexRoad, roadName, idAlignment, alignName, ShapeItem.ItemType.Line);
                        // Alignments beyond the palette size keep the default black;
                        // ApplyDefaultColors does not touch them because their id is not -1.
                        if (idAlignment < colors.Count)
                        {
                            item.ColorItem = colors[idAlignment];
                        }
                        item.LandXyz = roads[indexRoad].Alignments[idAlignment].GetMainAlignmentPoints();
                        IsValid(item.LandXyz);
                        // A null point list skips the line shape, but the Stations shape is still
                        // built.
                        if (item.LandXyz != null)
                        {
                            item.LandMax = GetExtremePoint(item.LandXyz, true);
                            item.LandMin = GetExtremePoint(item.LandXyz, false);
                            shapes.Add(item);
                        }
                        //======Create shape of cross sections.
                        item = new ShapeItem(indexRoad, roadName, idAlignment, alignName, ShapeItem.ItemType.Stations);
                        if (idAlignment < colors.Count)
                        {
                            item.ColorItem = colors[idAlignment];
                        }
                        // This first assignment is replaced further down by the filtered list of
                        // sections that lie on the alignment.
                        item.CrossSections = roads[indexRoad].Alignments[idAlignment].PureCrossectionsList;
                        // These three lists grow together, so index i refers to the same station
                        // in each, which DrawShape relies on.
                        BindingList<RoadDataModel.Road.CrossSection> _listCrossSection = new BindingList<RoadDataModel.Road.CrossSection>();
                        List<RoadDataModel.Common.SpaceXYZ> _listPoints = new List<RoadDataModel.Common.SpaceXYZ>();
                        List<double?> _listAngle = new List<double?>();
                        double[] _parametersX = null;
                        RoadDataModel.Road.CrossSectionCollection crossSectionCollection = roads[indexRoad].Alignments[idAlignment].PureCrossectionsList;
                        // Sorting by station puts the Stations points in order along the road,
                        // which the first and last labels and the label spacing in DrawShape
                        // depend on. The model's own collection is sorted in place.
                        crossSectionCollection.SortCrossSectionsBySTA();
                        foreach (RoadDataModel.Road.CrossSection idemCrossSection in crossSectionCollection)
                        {
                            dStation = idemCrossSection.Sta;
                            // Stations that have no point on the alignment are skipped together
                            // with their cross sections, so points, angles and sections stay aligned.
                            RoadDataModel.Common.SpaceXYZ _Xyz = ((BaseAlignment)roads[indexRoad].Alignments[idAlignment]).GetPointAtLength(dStation, null);
                            if (_Xyz != null)
                            {
                                _listCrossSection.Add(idemCrossSection);
                                if (_Xyz.HorizontalSegment != null)
                                {
                                    // The tangent parameters give the tick direction as angle =
                                    // -atan(p0 / p1). Parameters {0, 1, c} give angle 0, which
                                    // DrawShape draws as a vertical tick. Only three-element
                                    // results are used; otherwise null is stored and the station
                                    // is drawn as a circle.
                                    _parametersX = ((IElement)_Xyz.HorizontalSegment).GetTangentParameters(_Xyz);
                                }
                                _listPoints.Add(_Xyz);
                                if (_parametersX != null && _parametersX.Length == 3)
                                {
                                    _listAngle.Add(-Math.Atan(_parametersX[0] / _parametersX[1]));
                                }
                                else
                                {
                                    _listAngle.Add(null);
                                }
                            }
                        }
                        IsValid(_listPoints);
                        // item.LandXyz is still the new item's empty list here, so this branch
                        // runs for every alignment.
                        if (item.LandXyz != null)
                        {
                            item.LandXyz = _listPoints;
                            item.AngleLists = _listAngle;
                            item.CrossSections = _listCrossSection;
                            item.LandMax = GetExtremePoint(item.LandXyz, true);
                            item.LandMin = GetExtremePoint(item.LandXyz, false);
                            shapes.Add(item);
                        }
                        ++idAlignment;
                    }
                    ++indexRoad;
                }
                // convCooor is rebuilt from all shapes only after the loop; any conversion before
                // this point would use the previous window.
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Refresh();
            }
        }

        /// <summary>Create on road</summary>
        /// <param name="roadName">Road Name.</param>
        /// <param name="roadId">Road ID.</param>
        /// <param name="alignName">Alignment Name.</param>
        /// <param name="alignId">Alignment ID.</param>
        /// <param name="order">Order of the shape.</param>
        /// <param name="visibleLineName">Visible idem Name.</param>
        /// <param name="listSpaceXyz">Represents points land.</param>
        /// <param name="viewDirection">Represents screen view direction.</param>
        private void CreateLine(string roadName, int roadId, string alignName, int alignId, int order, bool visibleLineName, List<RoadDataModel.Common.SpaceXYZ> listSpaceXyz, ViewDirection viewDirection)
        {
            // Adds one Line shape. Nothing is fitted or painted here; the public Set* callers do
            // that. A null list adds nothing.
            if (listSpaceXyz == null)
                return;
            string _alignName = alignName == null ? string.Empty : alignName;

            ShapeItem item = new ShapeItem(roadId, roadName, alignId, _alignName, ShapeItem.ItemType.Line);
            // Negative ids such as -1 from the anonymous Set* overloads take the first palette
            // colour, and ApplyDefaultColors later recolours every shape with id -1. Ids beyond
            // the palette stay black.
            if (alignId < colors.Count)
            {
                if (alignId < 0)
                {
                    item.ColorItem = colors[0];
                }
                else
                {
                    item.ColorItem = colors[alignId];
                }
            }
            //======Create shape of land.
            if (viewDirection == ViewDirection.elevation)
            {
                // Elevation shapes plot each point's Length against its Z as (Length, Z, 0).
                // Points without Z are dropped, so the list can shrink.
                List<RoadDataModel.Common.SpaceXYZ> newListSpaceXyz = new List<RoadDataModel.Common.SpaceXYZ>();
                foreach (RoadDataModel.Common.SpaceXYZ spaceXyz in listSpaceXyz)
                {
                    double? z = ((TemporaryXYZ)spaceXyz).Z;
                    if (z != null)
                    {
                        newListSpaceXyz.Add(new RoadDataModel.Common.SpaceXYZ(spaceXyz.Length, ((TemporaryXYZ)spaceXyz).Z.Value, 0));
                    }
                }
                listSpaceXyz = newListSpaceXyz;
            }
            // ShapeVisibility decides whether hover shows the length and whether station ticks use
            // angles.
            item.ShapeVisibility = viewDirection == ViewDirection.plane ? ShapeItem.ItemView.Plane : ShapeItem.ItemView.Elevation;
            // All parts added by one SetListsSpaceXYZ call share this order, which is what
            // ConnectLine joins on.
            item.Order = order;
            item.LandXyz = listSpaceXyz;
            item.VisibleText = visibleLineName;
            // Extents come from the converted list, so in elevation they span Length and height.
            item.LandMax = GetExtremePoint(listSpaceXyz, true);
            item.LandMin = GetExtremePoint(listSpaceXyz, false);
            shapes.Add(item);
        }

        /// <summary>Create on road cross section.</summary>
        /// <param name="roadName">Road Name.</param>
        /// <param name="roadId">Road ID.</param>
        /// <param name="alignName">Alignment Name.</param>
        /// <param name="alignId">Alignment ID.</param>
        /// <param name="listCrossSection">Represents the cross sections.</param>
        /// <param name="viewDirection">Represents screen view direction.</param>
        private void CreateCrossSections(string roadName, int roadId, string alignName, int alignId, BindingList<RoadDataModel.Road.CrossSection> listCrossSection, ViewDirection viewDirection)
        {
            // Builds one Stations shape from sections that carry their own CenterPoint, without
            // looking up an alignment. Sections without a center point are skipped, and in
            // elevation so are those without Z.
            string _alignmentName = alignName == null ? string.Empty : alignName;

            // Initialize
            ShapeItem item = new ShapeItem(roadId, roadName, alignId, _alignmentName, ShapeItem.ItemType.Stations);
            // Ids outside the palette, including -1, get the first colour.
            if (alignId > -1 && alignId < colors.Count)
            {
                item.ColorItem = colors[alignId];
            }
            else
            {
                item.ColorItem = colors[0];
            }
            RoadDataModel.Common.SpaceXYZ _Xyz = new RoadDataModel.Common.SpaceXYZ();
            double dStation;
            BindingList<RoadDataModel.Road.CrossSection> _listCrossSection = new BindingList<RoadDataModel.Road.CrossSection>();
            List<RoadDataModel.Common.SpaceXYZ> _listPoints = new List<RoadDataModel.Common.SpaceXYZ>();
            List<double?> _listAngle = new List<double?>();
            double[] _parametersX = null;

            foreach (RoadDataModel.Road.CrossSection _crossSection in listCrossSection)
            {
                dStation = _crossSection.Sta;
                _Xyz = _crossSection.CenterPoint;
                if (_Xyz != null)
                {
                    if (viewDirection == ViewDirection.plane)
                    {
                        // In plan each kept section adds its section, its center point and an
                        // angle entry together, keeping the three lists index-aligned.
                        _listCrossSection.Add(_crossSection);
                        _listPoints.Add(_Xyz);
                        if (_Xyz.HorizontalSegment != null)
                        {
                            _parametersX = ((IElement)_Xyz.HorizontalSegment).GetTangentParameters(_Xyz);
                        }
                        if (_parametersX != null && _parametersX.Length == 3)
                        {
                            _listAngle.Add(-Math.Atan(_parametersX[0] / _parametersX[1]));
                        }
                        else
                        {
                            _listAngle.Add(null);
                        }
                    }
                    else if (viewDirection == ViewDirection.elevation)
                    {
                        if (((TemporaryXYZ)_Xyz).Z != null)
                        {
                            _listCrossSection.Add(_crossSection);
                            // In elevation the point plots at (Sta, Z), matching the elevation
                            // lines from CreateLine.
                            _listPoints.Add(new RoadDataModel.Common.SpaceXYZ(dStation, ((TemporaryXYZ)_Xyz).Z.Value, 0));
                            //==============Calculate elevation
                            if (_Xyz != null && _Xyz.VerticalSegment != null)
                            {
                                // Elevation angles come from the vertical segment. DrawShape
                                // ignores angles for Elevation shapes, so here they only fill
                                // AngleLists; that list may be shorter than the points, and
                                // DrawShape checks its count.
                                if (_Xyz.VerticalSegment != null)
                                {
                                    _parametersX = ((IElement)_Xyz.VerticalSegment).GetTangentParameters(_Xyz);
                                }
                                if (_parametersX != null && _parametersX.Length == 3)
                                {
                                    _listAngle.Add(-Math.Atan(_parametersX[0] / _parametersX[1]));
                                }
                            }
                            else
                            { _listAngle.Add(null); }
                        }
                    }
                }
            }
            IsValid(_listPoints);
            // As in CreateRoads, this tests the new item's own list, so the shape is always added.
            if (item.LandXyz != null)//Checker and create GraphicsPath.
            {
                item.ShapeVisibility = viewDirection == ViewDirection.plane ? ShapeItem.ItemView.Plane : ShapeItem.ItemView.Elevation;
                item.CrossSections = _listCrossSection;
                item.LandXyz = _listPoints;

                item.LandMax = GetExtremePoint(item.LandXyz, true);
                item.LandMin = GetExtremePoint(item.LandXyz, false);
                item.AngleLists = _listAngle;
                shapes.Add(item);
            }
        }

        /// <summary>Create on Alignment part.</summary>
        /// <param name="roadName">Road Name.</param>
        /// <param name="roadId">Road ID.</param>
        /// <param name="alignId">Alignment ID.</param>
        /// <param name="alignmentPart">AlignmentPart.</param>
        private void CreateAlignmentPart(string roadName, int roadId, int alignId, RoadDataModel.Road.AlignmentPart alignmentPart)
        {
            // Adds a Line and a Stations shape for one alignment part, then refits and converts
            // the view; the callers repaint. Each of the two shapes takes its own new shapeOrder,
            // so ConnectLine never joins them to another shape.
            string tempAlignName = (alignmentPart.Name == null) ? string.Empty : alignmentPart.Name;
            //======Create shape of land.
            ShapeItem item = new ShapeItem(roadId, roadName, alignId, tempAlignName, ShapeItem.ItemType.Line);
            if (alignId > -1 && alignId < colors.Count)
            {
                item.ColorItem = colors[alignId];
            }
            else
            {
                item.ColorItem = colors[0];
            }
            item.LandXyz = alignmentPart.GetMainAlignmentPoints();
            if (item.LandXyz != null)
            {
                item.LandMax = GetExtremePoint(item.LandXyz, true);
                item.LandMin = GetExtremePoint(item.LandXyz, false);
                // A negative counter is raised to 0 first, so the first order handed out is at
                // least 1.
                if (shapeOrder < 0)
                {
                    shapeOrder = 0;
                }
                ++shapeOrder;
                item.Order = shapeOrder;
                shapes.Add(item);
            }
            //======Create shape of cross sections.
            item = new ShapeItem(roadId, roadName, alignId, tempAlignName, ShapeItem.ItemType.Stations);
            if (alignId > -1 && alignId < colors.Count)
            {
                item.ColorItem = colors[alignId];
            }
            else
            {
                item.ColorItem = colors[0];
            }
            RoadDataModel.Common.SpaceXYZ _Xyz = new RoadDataModel.Common.SpaceXYZ();
            double dStation;
            List<RoadDataModel.Common.SpaceXYZ> _listPoints = new List<RoadDataModel.Common.SpaceXYZ>();
            BindingList<RoadDataModel.Road.CrossSection> _listCrossSection = new BindingList<RoadDataModel.Road.CrossSection>();
            List<double?> _listAngle = new List<double?>();
            double[] _parametersX = null;

            foreach (RoadDataModel.Road.CrossSection crossSec in alignmentPart.CrossSections)
            {
                dStation = crossSec.Sta;
                // Unlike CreateCrossSections, each position is looked up on the part by station,
                // and stations off the part are dropped together with their sections.
                _Xyz = ((BaseAlignment)alignmentPart).GetPointAtLength(dStation, null);
                if (_Xyz != null)
                {
                    _listCrossSection.Add(crossSec);
                    _listPoints.Add(_Xyz);
                    if (_Xyz.HorizontalSegment != null)
                    {
                        _parametersX = ((IElement)_Xyz.HorizontalSegment).GetTangentParameters(_Xyz);
                    }
                    if (_parametersX != null && _parametersX.Length == 3)
                    {
                        // The tick angle uses the same -atan(p0 / p1) rule as CreateRoads; a null
                        // entry makes DrawShape draw a circle.
                        _listAngle.Add(-Math.Atan(_parametersX[0] / _parametersX[1]));
                    }
                    else
                    {
                        _listAngle.Add(null);
                    }
                }
            }

            item.CrossSections = _listCrossSection;
            item.LandXyz = _listPoints;
            item.AngleLists = _listAngle;
            // With this flag, DrawShape draws each tick from the section's right and left widths
            // scaled to pixels instead of a fixed length.
            item.UsedWidthWithColor = true;
            if (shapeOrder < 0)
            {
                shapeOrder = 0;
            }
            ++shapeOrder;
            item.Order = shapeOrder;
            if (item.LandXyz != null)//Checker and create GraphicsPath.
            {
                item.LandMax = GetExtremePoint(item.LandXyz, true);
                item.LandMin = GetExtremePoint(item.LandXyz, false);
                shapes.Add(item);
            }
            //======Convert data for view.
            convCooor = ConvDataToViewGraph();
            ChangeMaxMinPixel(RefreshMode.All);
        }

        /// <summary>Create on Alignment.</summary>
        /// <param name="roadName">Road Name.</param>
        /// <param name="roadId">Road ID.</param>
        /// <param name="alignId">Alignment ID.</param>
        /// <param name="alignment">Alignment.</param>
        private void CreateAlignment(string roadName, int roadId, int alignId, RoadDataModel.Road.Alignment alignment)
        {
            //======Create shape of land.
            string alignName = alignment.Name == null || alignment.Name == "" ? Resources.Strings.BViewRoad.ViewRoadNonName + alignId.ToString() : alignment.Name;
            // Same as CreateAlignmentPart but for a whole alignment. No angles are collected, so
            // every station is drawn as a small circle. The shapes keep Order -1, which makes them
            // appear in the AllRoad legend.
            ShapeItem item = new ShapeItem(roadId, roadName, alignId, alignName, ShapeItem.ItemType.Line);
            if (alignId < colors.Count)
            {
                item.ColorItem = colors[alignId];
            }
            item.LandXyz = alignment.GetMainAlignmentPoints();
            // With an empty point list GetExtremePoint returns the origin; ConvDataToViewGraph
            // leaves such empty shapes out of the fit.
            item.LandMax = GetExtremePoint(item.LandXyz, true);
            item.LandMin = GetExtremePoint(item.LandXyz, false);
            shapes.Add(item);

            item = new ShapeItem(roadId, roadName, alignId, alignName, ShapeItem.ItemType.Stations);
            if (alignId < colors.Count)
            {
                item.ColorItem = colors[alignId];
            }
            item.CrossSections = alignment.PureCrossectionsList;
            // Checker and create Alignment.
            double dStation;
            List<RoadDataModel.Common.SpaceXYZ> _listPoints = new List<RoadDataModel.Common.SpaceXYZ>();
            BindingList<RoadDataModel.Road.CrossSection> _listCrossSection = new BindingList<RoadDataModel.Road.CrossSection>();
            foreach (RoadDataModel.Road.CrossSection crossSec in alignment.PureCrossectionsList)
            {
                dStation = crossSec.Sta;
                // Stations that are off the alignment are dropped together with their sections,
                // keeping the points and sections index-aligned.
                RoadDataModel.Common.SpaceXYZ _Xyz = ((BaseAlignment)alignment).GetPointAtLength(dStation, null);
                if (_Xyz != null)
                {
                    _listCrossSection.Add(crossSec);
                    _listPoints.Add(_Xyz);
                }
            }
            item.CrossSections = _listCrossSection;
            item.LandXyz = _listPoints;
            if (item.LandXyz != null)
            {
                item.LandMax = GetExtremePoint(item.LandXyz, true);
                item.LandMin = GetExtremePoint(item.LandXyz, false);
                shapes.Add(item);
            }
            // The view is refitted from all shapes, then the cached screen points are refreshed.
            convCooor = ConvDataToViewGraph();
            ChangeMaxMinPixel(RefreshMode.All);
        }

        /// <summary>Paint legend above.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">eventargs.</param>
        private void OnLegendAbovePaint(object sender, PaintEventArgs e)
        {
            if (legendTop == legendType.above)
            {
                // The content is measured while it is drawn, and the picture box takes that size.
                Size sizeLegend = PaintLegend(e.Graphics);
                pictureBoxLegendAbove.Size = new Size(sizeLegend.Width, sizeLegend.Height);
                // The panel is capped at 220 pixels high with 20 extra pixels of width; shorter
                // legends get a 3 by 2 pixel border allowance instead.
                panelLegendAbove.Size = (sizeLegend.Height > 220) ? new Size(sizeLegend.Width + 20, 220) : new Size(sizeLegend.Width + 3, sizeLegend.Height + 2);
            }
        }

        /// <summary>Paint legend on the side.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">eventargs.</param>
        private void OnLegendLeftPaint(object sender, PaintEventArgs e)
        {
            if (!DesignMode && legendTop == legendType.left)
            {
                // The side legend draws into the group box; the returned size is not used there.
                PaintLegend(e.Graphics);
            }
        }

        /// <summary>Paint legend content.</summary>
        /// <param name="g">graphic where paint.</param>
        /// <returns>Returns the actual size table content.</returns>
        private Size PaintLegend(Graphics g)
        {
            // Rows are 20 pixels apart starting at y = 30: a swatch from x = 10 to 32, with text
            // at x = 42. The widest text is tracked so the returned size fits it: two rows with 80
            // pixel text give (32 + 80 + 20, 70 + 10) = (132, 80).
            Font font = new Font("Microsoft Sans Serif", 8);
            SolidBrush solidBrush = new SolidBrush(Color.Black);
            Size sizeLegend = new Size();
            Pen penColor = null;
            Point point = new Point(10, 30), point2 = new Point(32, 30);
            int step = 20;
            if (shapes != null && shapes.Count > 0)
            {
                // Road, RoadProfil and RoadAndTerrain show one fixed road row in a set colour
                // rather than rows per shape; the text depends on whether the content is Road.
                if (legendContent == LegendContentType.Road ||
                        legendContent == LegendContentType.RoadProfil ||
                        legendContent == LegendContentType.RoadAndTerrain)
                {
                    float _widthLine = 10;
                    penColor = new Pen(Color.FromArgb(51, 153, 255), _widthLine);
                    string str = (legendContent == LegendContentType.Road ? Resources.Strings.BViewRoad.ViewRoadLegend_Road : Resources.Strings.BViewRoad.ViewRoadLegend_RoadProfile);
                    g.DrawLine(penColor, point, point2);
                    g.DrawString(str, font, solidBrush, point2.X + 10, point2.Y - 6);
                    // TextRenderer measures in pixels with the same font, so the returned width
                    // fits the drawn text.
                    Size __Size = TextRenderer.MeasureText(str, font);
                    if (__Size.Width > sizeLegend.Width)
                    {
                        sizeLegend.Width = __Size.Width;
                    }
                    point.Y += step;
                    point2.Y += step;
                }
                // RoadAndTerrain adds the terrain row; AllRoad lists the shapes themselves
                // instead.
                if (legendContent == LegendContentType.RoadAndTerrain)
                {
                    float _widthLine = 10;
                    string str = Resources.Strings.BViewRoad.ViewRoadLegend_TerainProfile;
                    penColor = new Pen(Color.FromArgb(153, 204, 0), _widthLine);
                    g.DrawLine(penColor, point, point2);
                    g.DrawString(str, font, solidBrush, point2.X + 10, point2.Y - 6);
                    Size __Size = TextRenderer.MeasureText(str, font);
                    if (__Size.Width > sizeLegend.Width)
                    {
                        sizeLegend.Width = __Size.Width;
                    }
                    point.Y += step;
                    point2.Y += step;
                }
                else if (legendContent == LegendContentType.AllRoad)
                {
                    foreach (ShapeItem shape in shapes)
                    {
                        // Shapes built by CreateLine and CreateAlignmentPart carry a positive
                        // Order and are left out. The rest keep -1 and are listed once
                        // ChangeMaxMinPixel has marked them Visible, if they have points.
                        if (shape.Order < 0 && shape.IsAxis && shape.Visible &&
                            shape.LandXyz.Count > 0)
                        {
                            // The swatch width follows the shape's WidthLine but is capped at 10
                            // pixels.
                            float _widthLine = (shape.WidthLine < 10) ? shape.WidthLine : 10;
                            penColor = new Pen(shape.ColorItem, _widthLine);
                            string str = shape.AlignementName;
                            if (str == null)
                                str = string.Empty;
                            if (shape.ShapeType == ShapeItem.ItemType.Line)
                            {
                                g.DrawLine(penColor, point, point2);
                            }
                            // Stations rows get a short vertical tick and the localised stations
                            // suffix instead of a horizontal line.
                            if (shape.ShapeType == ShapeItem.ItemType.Stations)
                            {
                                g.DrawLine(penColor, new PointF(point.X + 10, point.Y - 10), new PointF(point.X + 10, point.Y + 6));
                                str += " " + Resources.Strings.BViewRoad.ViewRoadStations;
                            }
                            g.DrawString(str, font, solidBrush, point2.X + 10, point2.Y - 6);
                            point.Y += step;
                            point2.Y += step;
                            Size __Size = TextRenderer.MeasureText(str, font);
                            if (__Size.Width > sizeLegend.Width)
                            {
                                sizeLegend.Width = __Size.Width;
                            }
                            penColor.Dispose();
                        }
                    }
                }
            }
            // Marker swatches are drawn 10 pixels further right, as vertical ticks around that
            // point.
            point.X += 10;
            if (markers != null && markers.Count > 0)
            {
                bool hasAbutment = false, hasPier = false, hasTrim = false, hasFree = false;
                // Each marker type appears once, in the order its first marker occurs, using that
                // marker's colour and width. Circle markers get no legend row.
                foreach (Marker idem in markers)
                {
                    if (!hasAbutment && idem.MarkerType == Marker.MarkerTypeEnum.Abutment)
                    {
                        penColor = new Pen(idem.Color, idem.Width);
                        g.DrawLine(penColor, new PointF(point.X, point.Y - 6), new PointF(point.X, point.Y + 10));
                        string sStrAbutment = Resources.Strings.BViewRoad.ViewRoadAbutment;
                        g.DrawString(sStrAbutment, font, solidBrush, point2.X + 10, point2.Y - 6);
                        point.Y += step;
                        point2.Y += step;
                        Size __Size = TextRenderer.MeasureText(sStrAbutment, font);
                        if (__Size.Width > sizeLegend.Width)
                        {
                            sizeLegend.Width = __Size.Width;
                        }
                        hasAbutment = true;
                        penColor.Dispose();
                    }
                    else if (!hasPier && idem.MarkerType == Marker.MarkerTypeEnum.Pier)
                    {
                        penColor = new Pen(idem.Color, idem.Width);
                        g.DrawLine(penColor, new PointF(point.X, point.Y - 6), new PointF(point.X, point.Y + 10));
                        string sStrPier = Resources.Strings.BViewRoad.ViewRoadPier;
                        g.DrawString(sStrPier, font, solidBrush, point2.X + 10, point2.Y - 6);
                        point.Y += step;
                        point2.Y += step;
                        Size __Size = TextRenderer.MeasureText(sStrPier, font);
                        if (__Size.Width > sizeLegend.Width)
                        {
                            sizeLegend.Width = __Size.Width;
                        }
                        hasPier = true;
                        penColor.Dispose();
                    }
                    else if (!hasTrim && idem.MarkerType == Marker.MarkerTypeEnum.Trim)
                    {
                        penColor = new Pen(idem.Color, idem.Width);
                        g.DrawLine(penColor, new PointF(point.X, point.Y - 6), new PointF(point.X, point.Y + 10));
                        string sStrTrim = Resources.Strings.BViewRoad.ViewRoadTrim;
                        g.DrawString(sStrTrim, font, solidBrush, point2.X + 10, point2.Y - 6);
                        point.Y += step;
                        point2.Y += step;
                        Size __Size = TextRenderer.MeasureText(sStrTrim, font);
                        if (__Size.Width > sizeLegend.Width)
                        {
                            sizeLegend.Width = __Size.Width;
                        }
                        hasTrim = true;
                        penColor.Dispose();
                    }
                    else if (!hasFree && idem.MarkerType == Marker.MarkerTypeEnum.Free)
                    {
                        penColor = new Pen(idem.Color, idem.Width);
                        // The free marker swatch is a 4 pixel circle rather than a tick.
                        g.DrawEllipse(penColor, point.X - 2, point.Y - 2, 4, 4);
                        string sStrFree = Resources.Strings.BViewRoad.ViewRoadMarkerFree;
                        g.DrawString(sStrFree, font, solidBrush, point2.X + 10, point2.Y - 6);
                        point.Y += step;
                        point2.Y += step;
                        Size __Size = TextRenderer.MeasureText(sStrFree, font);
                        if (__Size.Width > sizeLegend.Width)
                        {
                            sizeLegend.Width = __Size.Width;
                        }
                        hasFree = true;
                        penColor.Dispose();
                    }
                }
                font.Dispose();
                solidBrush.Dispose();
            }
            return new Size(point2.X + sizeLegend.Width + 20, point2.Y + 10);
        }

        /// <summary>Clamp a land point between two other points.</summary>
        /// <param name="landA">Point land.</param>
        /// <param name="landB">Point land min.</param>
        /// <param name="landC">Point land max.</param>
        /// <returns>Point land with the original coordinates of landA.</returns>
        private static RoadDataModel.Common.SpaceXYZ ClampPoint(RoadDataModel.Common.SpaceXYZ landA, RoadDataModel.Common.SpaceXYZ landB, RoadDataModel.Common.SpaceXYZ landC)
        {
            // Edits landA in place so it lies at most 1000 land units beyond the range
            // landB..landC on each axis; for example x = -5000 with range 0..100 becomes 0. The
            // returned point is built from landA's coordinates before that edit, with Z 0. It
            // returns null when any argument is null.
            if ((landA != null) && (landB != null) && (landC != null))
            {
                double max = 1000;
                double originalX = ((TemporaryXYZ)landA).X;
                if (((TemporaryXYZ)landA).X < ((TemporaryXYZ)landB).X - max)
                    ((TemporaryXYZ)landA).X = ((TemporaryXYZ)landB).X;
                else if (((TemporaryXYZ)landA).X > ((TemporaryXYZ)landC).X + max)
                    ((TemporaryXYZ)landA).X = ((TemporaryXYZ)landC).X;
                double originalY = ((TemporaryXYZ)landA).Y;
                if (((TemporaryXYZ)landA).Y < ((TemporaryXYZ)landB).Y - max)
                    ((TemporaryXYZ)landA).Y = ((TemporaryXYZ)landB).Y;
                else if (((TemporaryXYZ)landA).Y > ((TemporaryXYZ)landC).Y + max)
                    ((TemporaryXYZ)landA).Y = ((TemporaryXYZ)landC).Y;
                return new RoadDataModel.Common.SpaceXYZ(originalX, originalY, 0);
            }
            return null;
        }

        /// <summary>Data model to graph main.</summary>
        /// <returns>Data in graph.</returns>
        private ConvCoord ConvDataToViewGraph()
        {
            // The fitted extent is the union of the bounding boxes of all non-empty shapes. When
            // no shape exists and terrain is visible, the terrain extent is used instead. The
            // result is padded and turned into a ConvCoord, which is also stored in convCooor.
            // With nothing loaded a default ConvCoord is returned, and the callers assign it.
            RoadDataModel.Common.SpaceXYZ _totalLandMax = new RoadDataModel.Common.SpaceXYZ(0, 0, 0);
            RoadDataModel.Common.SpaceXYZ _totalLandMin = new RoadDataModel.Common.SpaceXYZ(0, 0, 0);
            bool hasConv = false;
            if (shapes != null && shapes.Count > 0)
            {
                List<RoadDataModel.Common.SpaceXYZ> _listMinXYZ = new List<RoadDataModel.Common.SpaceXYZ>();
                List<RoadDataModel.Common.SpaceXYZ> _listMaxXYZ = new List<RoadDataModel.Common.SpaceXYZ>();
                foreach (ShapeItem item in shapes)
                {
                    // Empty shapes are left out so their origin extents do not stretch the view to
                    // (0, 0).
                    if (item.LandXyz.Count > 0)
                    {
                        _listMinXYZ.Add(item.LandMin);
                        _listMaxXYZ.Add(item.LandMax);
                    }
                }
                // The minimum of the minima and the maximum of the maxima give the overall box;
                // GetExtremePoint works per axis.
                _totalLandMin = GetExtremePoint(_listMinXYZ, false);
                _totalLandMax = GetExtremePoint(_listMaxXYZ, true);
                if (terrainRectangle != null && visibleRectTerrain == true)
                {
                    RoadDataModel.Common.SpaceXYZ __totalLandMin = GetExtremePoint(terrainRectangle, false);
                    RoadDataModel.Common.SpaceXYZ __totalLandMax = GetExtremePoint(terrainRectangle, true);
                    // ClampPoint returns both corners of the rectangle's box with their
                    // coordinates unchanged, so a visible terrain rectangle's extent replaces the
                    // shapes' extent.
                    _totalLandMin = ClampPoint(__totalLandMin, _totalLandMin, _totalLandMax);
                    _totalLandMax = ClampPoint(__totalLandMax, _totalLandMin, _totalLandMax);
                }
                hasConv = true;
            }
            else if (visibleTerrain && terrain != null)
            {
                if (visibleTerrain && terrain != null)
                {
                    if ((terrain.Land.Count > 0) && (terrain.LandMin != null) && (terrain.LandMax != null))
                    {
                        // The extent is cloned so that the padding below does not move the stored
                        // terrain extent.
                        _totalLandMin = terrain.LandMin.Clone();
                        _totalLandMax = terrain.LandMax.Clone();
                        if (terrainRectangle != null && visibleRectTerrain == true)
                        {
                            RoadDataModel.Common.SpaceXYZ __totalLandMin = GetExtremePoint(terrainRectangle, false);
                            RoadDataModel.Common.SpaceXYZ __totalLandMax = GetExtremePoint(terrainRectangle, true);
                            _totalLandMin = ClampPoint(__totalLandMin, _totalLandMin, _totalLandMax);
                            _totalLandMax = ClampPoint(__totalLandMax, _totalLandMin, _totalLandMax);
                        }
                        hasConv = true;
                    }
                }
            }
            if (hasConv)
            {
                // Each axis is padded by 15 percent of its span on both sides, so X from 0 to 100
                // becomes -15 to 115. A zero span gets no padding.
                double diff = Math.Abs(((TemporaryXYZ)_totalLandMax).X - ((TemporaryXYZ)_totalLandMin).X) * 0.15;
                ((TemporaryXYZ)_totalLandMin).X = ((TemporaryXYZ)_totalLandMin).X - diff;
                ((TemporaryXYZ)_totalLandMax).X = ((TemporaryXYZ)_totalLandMax).X + diff;
                diff = Math.Abs(((TemporaryXYZ)_totalLandMax).Y - ((TemporaryXYZ)_totalLandMin).Y) * 0.15;
                ((TemporaryXYZ)_totalLandMin).Y = ((TemporaryXYZ)_totalLandMin).Y - diff;
                ((TemporaryXYZ)_totalLandMax).Y = ((TemporaryXYZ)_totalLandMax).Y + diff;
                // The scale type is read from the menu check, which SetScaleProportional and
                // ScaleXYProportion keep in step with scaleType.
                ConvCoord.ScaleTypeEnum scaleTypeXY = toolStripMenuItemScaleProportional.Checked ? ConvCoord.ScaleTypeEnum.identicalXY : ConvCoord.ScaleTypeEnum.differentXY;
                // The canvas size in pixels becomes viewMax, so this has to run after the canvas
                // has been laid out.
                return convCooor = new ConvCoord(new PointF(panelCanvas.Width, panelCanvas.Height), _totalLandMin, _totalLandMax, scaleTypeXY);
            }
            return new ConvCoord();
        }

        /// <summary>Recompute the screen positions of shapes, markers and terrain.</summary>
        /// <param name="mode">What has to be recomputed.</param>
        private void ChangeMaxMinPixel(RefreshMode mode)
        {
            // Fills the cached screen points that painting and hit-testing read: shape Points, the
            // three marker screen points and terrain Screen, each group only in the modes that
            // name it. The hover dot is hidden first because its pixel position is stale after any
            // rescale.
            markDotLocation.X = int.MaxValue;
            if (convCooor != null)
            {
                if (mode == RefreshMode.All || mode == RefreshMode.Selection)
                {
                    if (shapes != null && shapes.Count > 0)
                    {
                        const float minWidthSelected = 21; //  Width in pixel Min of line selected.
                        // Selected overlays are as wide as twice DefaultLineWidth at the current X
                        // scale, rounded, so they widen when zooming in. A NaN result falls back
                        // to 21 pixels.
                        float pixelSize = (float)Math.Round(convCooor.ConvertToScreenSpace(2 * RoadDataModel.Common.Constants.DefaultLineWidth));
                        if (float.IsNaN(pixelSize))
                        {
                            pixelSize = minWidthSelected;
                        }
                        foreach (ShapeItem idem in shapes)
                        {
                            // Shapes without points keep their old Points and stay not visible.
                            if (idem.LandXyz.Count > 0)
                            {
                                List<PointF> tempPixelXy = new List<PointF>();
                                foreach (RoadDataModel.Common.SpaceXYZ idemXYZ in idem.LandXyz)
                                {
                                    tempPixelXy.Add(convCooor.ConvertToScreenXY(idemXYZ));
                                }
                                idem.Points = tempPixelXy.ToArray();
                                // Visible is set here rather than at creation, so a shape is
                                // drawn, and listed in the AllRoad legend, only after its first
                                // conversion.
                                idem.Visible = true;
                                //  Color item selected with width.
                                if (idem.Selected > 0)
                                {
                                    idem.ColorItem = Color.FromArgb(50, 102, 102, 102); //  gray color.
                                    // This replaces the WidthLine of 3 set in SelectAligmentPart.
                                    // DrawShape multiplies it by widthCommonLine and keeps it at
                                    // least 11 pixels.
                                    idem.WidthLine = pixelSize;
                                }
                            }
                        }
                    }
                }
                if (mode == RefreshMode.All || mode == RefreshMode.Selection || mode == RefreshMode.Markers)
                {
                    if (markers != null && markers.Count > 0)
                    {
                        foreach (Marker idem in markers)
                        {
                            // Markers missing any of their three land points keep their old screen
                            // points.
                            if (idem.SpaceXYZCenter != null && idem.SpaceXYZStart != null && idem.SpaceXYZEnd != null)
                            {
                                idem.ScreenXYCenter = convCooor.ConvertToScreenXY(idem.SpaceXYZCenter);
                                idem.ScreenXYStart = convCooor.ConvertToScreenXY(idem.SpaceXYZStart);
                                idem.ScreenXYEnd = convCooor.ConvertToScreenXY(idem.SpaceXYZEnd);
                            }
                        }
                    }
                }
                if (mode == RefreshMode.All || mode == RefreshMode.Selection || mode == RefreshMode.Terrain)
                {
                    if (terrain != null && terrain.Land.Count > 0)
                    {
                        List<PointF> tempPixelXy = new List<PointF>();
                        for (int i = 0; i < terrain.Land.Count; i++)
                        {
                            tempPixelXy.Add(convCooor.ConvertToScreenXY(terrain.Land[i]));
                        }
                        // The old screen list is cleared and replaced with a new one of the same
                        // length as Land.
                        terrain.Screen.Clear();
                        terrain.Screen = tempPixelXy;
                    }
                }
            }
        }

        /// <summary>Get max land one or for SpaceXyzList.</summary>
        /// <param name="spaceXyz">List of point land.</param>
        /// <param name="max">Value if true get point land max.</param>
        /// <returns>Point max or min.</returns>
        private RoadDataModel.Common.SpaceXYZ GetExtremePoint(List<RoadDataModel.Common.SpaceXYZ> spaceXyz, bool max)
        {
            // Works per axis, so the result need not be one of the points: (1, 5) and (3, 2) give
            // max (3, 5) and min (1, 2). Z is always 0, and a null or empty list gives the origin.
            if (spaceXyz != null && spaceXyz.Count > 0)
            {
                double x = ((TemporaryXYZ)spaceXyz[0]).X, y = ((TemporaryXYZ)spaceXyz[0]).Y;

                if (max)
                {
                    for (int i = 1; i < spaceXyz.Count; i++)
                    {
                        if (((TemporaryXYZ)spaceXyz[i]).X > x)
                        {
                            x = ((TemporaryXYZ)spaceXyz[i]).X;
                        }
                        if (((TemporaryXYZ)spaceXyz[i]).Y > y)
                        {
                            y = ((TemporaryXYZ)spaceXyz[i]).Y;
                        }
                    }
                }
                if (!max)
                {
                    for (int i = 0; i < spaceXyz.Count; i++)
                    {
                        if (((TemporaryXYZ)spaceXyz[i]).X < x)
                        {
                            x = ((TemporaryXYZ)spaceXyz[i]).X;
                        }
                        if (((TemporaryXYZ)spaceXyz[i]).Y < y)
                        {
                            y = ((TemporaryXYZ)spaceXyz[i]).Y;
                        }
                    }
                }
                return new RoadDataModel.Common.SpaceXYZ(x, y, 0);
            }
            return new RoadDataModel.Common.SpaceXYZ(0, 0, 0);
        }

        /// <summary>Change color without attribute color.</summary>
        private void ApplyDefaultColors()
        {
            // Recolours only shapes with AlignmentID -1, which come from the anonymous Set*
            // overloads and from SetAlignmentPart without ids.
            int iC = 0;
            int[] colorIndexes = { 1, 2, 6, 12, 18, 0, 10, 13, 19 };
            foreach (ShapeItem idem in shapes)
            {
                if (idem.AlignmentID == -1)
                {
                    // Stations get a fixed colour when StationIsGray is on, and shapes with hidden
                    // names get the colour the code marks as ground.
                    if (stationIsGray && idem.ShapeType == ShapeItem.ItemType.Stations)
                    {
                        idem.ColorItem = Color.FromArgb(192, 192, 192);
                    }
                    else if (!idem.VisibleText)
                    {
                        idem.ColorItem = Color.FromArgb(153, 204, 0); // Color ground.
                    }
                    else
                    {
                        // iC wraps after reaching 2, so successive shapes take colors[1],
                        // colors[2], colors[1] and so on.
                        if (iC > 1)
                        {
                            iC = 0;
                        }
                        idem.ColorItem = colors[colorIndexes[iC]];
                        iC++;
                    }
                }
            }
        }

        /// <summary>Select and display zone.</summary>
        /// <param name="graphic">Graphics where display.</param>
        private void DrawZone(Graphics graphic)
        {
            // Dashed rectangle, 10 pixels on and 10 off, from the press point to the current mouse
            // point. DrawContent draws it while isSelectingZone is set.
            Pen borderColor = new Pen(SystemColors.ControlDark, 1);
            borderColor.DashStyle = DashStyle.Dash;
            borderColor.DashPattern = new[] { 10f, 10f };
            graphic.DrawRectangle(borderColor, GetZoneRectangle(mouseDownLocation, mouseMoveLocation, null));
            borderColor.Dispose();
        }

        /// <summary>Draw a text vertically.</summary>
        /// <param name="book">The text.</param>
        /// <param name="ppoint">Position in screen.</param>
        /// <param name="g">Graphic where display.</param>
        /// <param name="reverse">Displays vertical or horizontal.</param>
        private void DrawVerticalText(string book, PointF ppoint, Graphics g, bool reverse)
        {
            Font font = new Font("Microsoft Sans Serif", 8);
            Size _size = TextRenderer.MeasureText(book, font);
            // After the -90 degree rotation, drawing at (-(y + offset), x) starts the text box at
            // screen (x, y + offset), reading upward. With reverse, the offset is the text width
            // plus heightTopLegend, so the text ends heightTopLegend below the point.
            int offset = reverse ? _size.Width + heightTopLegend : 0;
            g.RotateTransform(-90);
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit;
            g.DrawString(book, font, Brushes.Black, -(ppoint.Y + offset), ppoint.X);
            // The rotation is undone so that later drawing on the same Graphics is not turned.
            g.RotateTransform(90);
            font.Dispose();
        }

        /// <summary>Get the number format of a value.</summary>
        /// <param name="convertNumber">Double number.</param>
        /// <returns>The number format.</returns>
        private string GetNumberFormat(double convertNumber)
        {
            // Magnitudes of 1 or more get no decimals. Smaller ones get enough decimals to show
            // about two significant digits: 0.5 gives -log10(0.5) + 2 = 2.3, so N2, and 0.05 gives
            // N3.
            string formatNumber = "N0";
            convertNumber = Math.Abs(convertNumber);
            if (convertNumber < 1)
            {
                formatNumber = "N" + (int)(-Math.Log10(convertNumber) + 2);
            }
            return formatNumber;
        }

        /// <summary>Round value with decimal.</summary>
        /// <param name="roundValue">The double number in land or screen.</param>
        /// <param name="decimalRound">Decimal in integer.</param>
        /// <returns>New value round.</returns>
        private double RoundSignificant(double roundValue, int decimalRound)
        {
            // Rounds to decimalRound significant digits. For magnitudes of 1 or more, power counts
            // the integer digits: 1234.5 with 2 gives power 4, divisor 10^(4 - 2) = 100, and
            // round(12.345) * 100 = 1200. Smaller magnitudes end up rounded to decimalRound
            // decimal places, since power stays 0 there, so 0.1234 with 2 gives 0.12. Zero returns
            // 0.
            int power = 0;
            double divisor = 1;
            double result = 0;
            if (roundValue == 0)
            {
                result = 0;
            }
            else
            {
                if (Math.Abs(roundValue) >= 1)
                {
                    // The loop has an empty body: power grows until dividing by 10^power truncates
                    // to 0.
                    for (; Math.Truncate(Math.Abs(roundValue) / Math.Pow(10, power)) > 0; power++) ;
                    divisor = Math.Pow(10, power - decimalRound);
                    roundValue = roundValue / divisor;
                    roundValue = Math.Round(roundValue, 0);
                    result = roundValue * divisor;
                }
                else
                {
                    while (Math.Truncate(Math.Abs(roundValue) * Math.Pow(10, power)) < 0)
                    {
                        power++;
                    }
                    roundValue = Math.Round(roundValue, power + decimalRound);
                    result = roundValue;
                }
            }
            return result;
        }

        /// <summary>Round axis X and Y in land.</summary>
        /// <param name="xArea">Minimum step in screen.</param>
        /// <param name="yArea">Maximum step in screen.</param>
        /// <returns>The double array with four values rounds.</returns>
        private double[] GetRoundedSteps(double xArea, double yArea)
        {
            // Finds a round grid step per axis whose pixel length falls between xArea and yArea.
            // It measures from the screen position of land (0, 0), takes the land value midway
            // through that pixel band, and rounds it to 1, 2, 3 and more significant digits until
            // its pixel offset lies inside the band. It returns screen X, land X step, screen Y
            // and land Y step.
            RoadDataModel.Common.SpaceXYZ spaceXyzScreen = convCooor.ConvertToScreenSpaceXyz(new RoadDataModel.Common.SpaceXYZ(0, 0, 0));
            RoadDataModel.Common.SpaceXYZ leftBottomArea = new RoadDataModel.Common.SpaceXYZ(xArea + ((TemporaryXYZ)spaceXyzScreen).X, -xArea + ((TemporaryXYZ)spaceXyzScreen).Y, 0);
            RoadDataModel.Common.SpaceXYZ rightTopArea = new RoadDataModel.Common.SpaceXYZ(yArea + ((TemporaryXYZ)spaceXyzScreen).X, -yArea + ((TemporaryXYZ)spaceXyzScreen).Y, 0);
            RoadDataModel.Common.SpaceXYZ centerPoint = new RoadDataModel.Common.SpaceXYZ((((TemporaryXYZ)rightTopArea).X + ((TemporaryXYZ)leftBottomArea).X) / 2, (((TemporaryXYZ)rightTopArea).Y + ((TemporaryXYZ)leftBottomArea).Y) / 2, 0);
            // The land center equals (xArea + yArea) / 2 divided by the scale: a 35..85 pixel band
            // at 2 pixels per unit gives 30 on X.
            RoadDataModel.Common.SpaceXYZ centerPointLand = convCooor.ConvertToLandSpaceXyz(centerPoint);

            //Round axis x.
            int decimalPower = 0;
            double roundValue;
            RoadDataModel.Common.SpaceXYZ roundScreen;
            do
            {
                decimalPower++;
                // At 30, one significant digit already gives 30, whose pixel offset of 60 lies in
                // 35..85, so the loop ends at once. unitFactor makes the rounding happen in feet
                // with imperial units, then converts back.
                roundValue = RoundSignificant(unitFactor * ((TemporaryXYZ)centerPointLand).X, decimalPower) / unitFactor;
                RoadDataModel.Common.SpaceXYZ roundLand = new RoadDataModel.Common.SpaceXYZ(roundValue, 0, 0);
                roundScreen = convCooor.ConvertToScreenSpaceXyz(roundLand);
            }
            while (((TemporaryXYZ)roundScreen).X < ((TemporaryXYZ)leftBottomArea).X || ((TemporaryXYZ)roundScreen).X > ((TemporaryXYZ)rightTopArea).X);

            double[] result = new double[4];
            result[0] = ((TemporaryXYZ)roundScreen).X;
            result[1] = roundValue;
            //Round axis y.
            decimalPower = 0;
            // Same search on Y, where screen Y decreases as land Y grows, so the band runs from
            // origin Y - xArea up to origin Y - yArea.
            do
            {
                decimalPower++;
                roundValue = RoundSignificant(unitFactor * ((TemporaryXYZ)centerPointLand).Y, decimalPower) / unitFactor;
                RoadDataModel.Common.SpaceXYZ roundLand = new RoadDataModel.Common.SpaceXYZ(0, roundValue, 0);
                roundScreen = convCooor.ConvertToScreenSpaceXyz(roundLand);
            }
            while (((TemporaryXYZ)roundScreen).Y > ((TemporaryXYZ)leftBottomArea).Y || ((TemporaryXYZ)roundScreen).Y < ((TemporaryXYZ)rightTopArea).Y);
            result[2] = ((TemporaryXYZ)roundScreen).Y;
            result[3] = roundValue;
            return result;
        }

        /// <summary>Array for create matrix in display.</summary>
        /// <param name="widthPixMax">Minimum step in screen.</param>
        /// <param name="heightPixMax">Maximum step in screen.</param>
        /// <returns>New array point land.</returns>
        private List<List<RoadDataModel.Common.SpaceXYZ>> CreateGridPoints(double widthPixMax, double heightPixMax)
        {
            double[] xyArray = new double[4];

            // unitFactor is refreshed from the current units on every call, before the step search
            // reads it.
            bool isMetric = !this.Extension.UnitsBridge.IsImperialLength;
            //  True: Metric length (Metres), False: Imperial length (Feet).
            unitFactor = isMetric ? 1 : 3.280839895;

            xyArray = GetRoundedSteps(widthPixMax, heightPixMax);
            double roundXPointLand = Math.Abs(xyArray[1]);
            double roundYPointLand = Math.Abs(xyArray[3]);
            // The Y step decides how many decimals numberFormat has.
            string numberFormat = GetNumberFormat(xyArray[3]);
            //============================================
            RoadDataModel.Common.SpaceXYZ tempLandMin = convCooor.LandMin;
            RoadDataModel.Common.SpaceXYZ tempLandMax = convCooor.LandMax;
            List<List<RoadDataModel.Common.SpaceXYZ>> _XyzList = new List<List<RoadDataModel.Common.SpaceXYZ>>();
            List<RoadDataModel.Common.SpaceXYZ> _listXyzRound = new List<RoadDataModel.Common.SpaceXYZ>();
            RoadDataModel.Common.SpaceXYZ widthRoundPoint;
            double k;
            // Ticks are whole multiples of the step, from the truncated start up to but not
            // including the max. A window -15..115 with step 30 starts at truncate(-0.5) = 0 and
            // gives 0, 30, 60, 90. Truncation is toward zero, so a window starting at -45 begins
            // at -30.
            for (k = Math.Truncate(((TemporaryXYZ)tempLandMin).X / roundXPointLand); k * roundXPointLand < ((TemporaryXYZ)tempLandMax).X; k++)
            {
                double roundW = k * roundXPointLand;
                widthRoundPoint = new RoadDataModel.Common.SpaceXYZ(roundW, 0, 0);
                widthRoundPoint.Name = unitFactor == -1 ? roundW.ToString(numberFormat) : FormatStation(roundW);
                _listXyzRound.Add(widthRoundPoint);
            }
            // Index 0 holds the X ticks and index 1 the Y ticks; each point carries its label in
            // Name.
            _XyzList.Add(_listXyzRound);
            _listXyzRound = new List<RoadDataModel.Common.SpaceXYZ>();
            for (k = Math.Truncate(((TemporaryXYZ)tempLandMin).Y / roundYPointLand); k * roundYPointLand < ((TemporaryXYZ)tempLandMax).Y; k++)
            {
                double roundH = k * roundYPointLand;
                widthRoundPoint = new RoadDataModel.Common.SpaceXYZ(0, roundH, 0);
                widthRoundPoint.Name = unitFactor == -1 ? roundH.ToString(numberFormat) : FormatStation(roundH);
                _listXyzRound.Add(widthRoundPoint);
            }
            _XyzList.Add(_listXyzRound);
            return _XyzList;
        }

        /// <summary>Draw the grid.</summary>
        /// <param name="graphic">Graphics where display content.</param>
        private void DrawGrid(Graphics graphic)
        {
            // Draws tick marks with labels on all four canvas edges, optional grid lines or dots,
            // and a small axis indicator in the lower-left corner.
            Color color = SystemColors.GrayText;
            Pen penPixelColor = new Pen(color, 1);
            Pen pen = new Pen(SystemColors.ControlLight, 1);
            Brush brushPixelColor = new SolidBrush(color);
            Font font = new Font("Microsoft Sans Serif", 9);

            // The target pixel band for one tick step starts at 35..85 pixels.
            double iWidthMin = 35;
            double iWidthMax = 85;

            int pixelWidth = 5;

            if (convCooor != null)
            {
                // The widest label is estimated from the larger absolute X bound of the window.
                double value = Math.Max(Math.Abs(((TemporaryXYZ)convCooor.LandMin).X), Math.Abs(((TemporaryXYZ)convCooor.LandMax).X));
                string stringValueX = FormatStation(value);
                int stringWidth = TextRenderer.MeasureText(stringValueX, font).Width;
                // When the widest X label is longer than 35 pixels, the band becomes that width to
                // that width plus 50, so labels do not overlap.
                if (stringWidth > iWidthMin)
                {
                    iWidthMin = stringWidth;
                    iWidthMax = stringWidth + 50;
                }
            }
            int pixelHeight = panelCanvas.Height;
            int pixelWidthMax = panelCanvas.Width;
            List<List<RoadDataModel.Common.SpaceXYZ>> listAreaM = CreateGridPoints(iWidthMin, iWidthMax);

            double values;
            double paceRoundXyzCorrect = 0;
            int iRepeat = 0;
            int pixelLine;
            // With more than two X ticks, the spacing of the first two decides the minor ticks:
            // over 40 pixels adds one, over 60 a second, and the spacing is split evenly. For
            // example, 70 pixels gives two minor ticks 23.3 pixels apart.
            if (listAreaM[0].Count > 2)
            {
                double x0 = ((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(listAreaM[0][0])).X;//X Value pixel in point land.
                double x1 = ((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(listAreaM[0][1])).X;//X Value pixel in point land.
                paceRoundXyzCorrect = x1 - x0;
                if (paceRoundXyzCorrect > 40)
                {
                    iRepeat++;
                }
                if (paceRoundXyzCorrect > 60)
                {
                    iRepeat++;
                }
                paceRoundXyzCorrect = paceRoundXyzCorrect / (iRepeat + 1);
            }
            foreach (RoadDataModel.Common.SpaceXYZ widthRoundPoint in listAreaM[0])
            {
                values = ((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(widthRoundPoint)).X;//X Value pixel in point land.
                // The 5 pixel minor ticks at top and bottom are drawn to the right of each major
                // tick.
                for (int repeat = 1; repeat <= iRepeat; repeat++)
                {
                    pixelLine = (int)(values + repeat * paceRoundXyzCorrect);
                    graphic.DrawLine(penPixelColor, pixelLine, 0, pixelLine, pixelWidth);
                    graphic.DrawLine(penPixelColor, pixelLine, pixelHeight - pixelWidth, pixelLine, pixelHeight);
                }

                pixelLine = (int)values;
                // Major ticks are 10 pixels long at the top edge and 15 at the bottom.
                graphic.DrawLine(penPixelColor, pixelLine, 0, pixelLine, 2 * pixelWidth);
                graphic.DrawLine(penPixelColor, pixelLine, pixelHeight - 3 * pixelWidth, pixelLine, pixelHeight);

                Size sizeText = TextRenderer.MeasureText(widthRoundPoint.Name, font);
                // The label is centred on its tick and drawn only when it fits entirely within the
                // canvas width. Grid lines also need the tick to be more than 50 pixels from
                // either side.
                values -= sizeText.Width / 2;
                if (values > 0 && values + sizeText.Width < pixelWidthMax)
                {
                    if (gridType == GridType.lines && pixelLine > 50 && pixelLine < pixelWidthMax - 50)
                    {
                        // Vertical grid lines stop 35 pixels short of the top and bottom, leaving
                        // room for the labels.
                        graphic.DrawLine(pen, pixelLine, 7 * pixelWidth, pixelLine, pixelHeight - 7 * pixelWidth);
                    }
                    pixelLine = (int)values;
                    graphic.DrawString(widthRoundPoint.Name, font, brushPixelColor, pixelLine, 3 * pixelWidth);
                    graphic.DrawString(widthRoundPoint.Name, font, brushPixelColor, pixelLine, pixelHeight - sizeText.Height - 4 * pixelWidth);
                }
            }
            double paceRoundY = 0;
            int iRepeatY = 0;
            if (listAreaM[1].Count > 2)
            {
                double y0 = ((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(listAreaM[1][0])).Y;//Y Value pixel in point land.
                double y1 = ((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(listAreaM[1][1])).Y;//Y Value pixel in point land.
                // The Y spacing is made a positive pixel count for the 40 and 60 pixel tests. It
                // is then turned negative again because higher land Y is higher on screen, at a
                // smaller pixel Y.
                paceRoundY = -(y1 - y0);
                if (paceRoundY > 40)
                {
                    iRepeatY++;
                }
                if (paceRoundY > 60)
                {
                    iRepeatY++;
                }
                paceRoundY = -paceRoundY / (iRepeatY + 1);
            }
            foreach (RoadDataModel.Common.SpaceXYZ heightRoundPoint in listAreaM[1])
            {
                double valueY = ((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(heightRoundPoint)).Y;//Y Value pixel in point land.
                for (int repeat = 1; repeat <= iRepeatY; repeat++)
                {
                    pixelLine = (int)(valueY + repeat * paceRoundY);
                    graphic.DrawLine(penPixelColor, 0, pixelLine, pixelWidth, pixelLine);
                    graphic.DrawLine(penPixelColor, pixelWidthMax - pixelWidth, pixelLine, pixelWidthMax, pixelLine);
                    // In points mode, each minor Y row gets a one-pixel dot at every major and
                    // minor X tick.
                    if (gridType == GridType.points)
                    {
                        foreach (RoadDataModel.Common.SpaceXYZ gridPointX in listAreaM[0])
                        {
                            int pixelX = (int)((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(gridPointX)).X;
                            graphic.DrawLine(penPixelColor, pixelX, pixelLine, pixelX + 1, pixelLine);
                            for (int repeatX = 1; repeatX <= iRepeat; repeatX++)
                            {
                                int pixelSubX = (int)(pixelX + repeatX * paceRoundXyzCorrect);
                                graphic.DrawLine(penPixelColor, pixelSubX, pixelLine, pixelSubX + 1, pixelLine);
                            }
                        }
                    }
                }

                pixelLine = (int)valueY;
                // Major Y ticks are 10 pixels long at both the left and right edges.
                graphic.DrawLine(penPixelColor, 0, pixelLine, 2 * pixelWidth, pixelLine);
                graphic.DrawLine(penPixelColor, pixelWidthMax - 2 * pixelWidth, pixelLine, pixelWidthMax, pixelLine);
                if (gridType == GridType.points)
                {
                    foreach (RoadDataModel.Common.SpaceXYZ gridPointX in listAreaM[0])
                    {
                        int pixelX = (int)((TemporaryXYZ)convCooor.ConvertToScreenSpaceXyz(gridPointX)).X;
                        graphic.DrawLine(penPixelColor, pixelX, pixelLine, pixelX + 1, pixelLine);
                        for (int repeatX = 1; repeatX <= iRepeat; repeatX++)
                        {
                            int pixelSubX = (int)(pixelX + repeatX * paceRoundXyzCorrect);
                            graphic.DrawLine(penPixelColor, pixelSubX, pixelLine, pixelSubX + 1, pixelLine);
                        }
                    }
                }
                Size sizeText = TextRenderer.MeasureText(heightRoundPoint.Name, font);
                valueY = valueY - sizeText.Height / 2;
                // Y labels need 25 pixels clear at the top and 35 plus the label height at the
                // bottom.
                if (valueY > 5 * pixelWidth && valueY + sizeText.Height + 7 * pixelWidth < pixelHeight)
                {
                    if (gridType == GridType.lines)
                    {
                        graphic.DrawLine(pen, 7 * pixelWidth, pixelLine, pixelWidthMax - 7 * pixelWidth, pixelLine);
                    }
                    // The labels appear at both the left and the right edge.
                    graphic.DrawString(heightRoundPoint.Name, font, brushPixelColor, 3 * pixelWidth, pixelLine);
                    graphic.DrawString(heightRoundPoint.Name, font, brushPixelColor, pixelWidthMax - sizeText.Width - 3 * pixelWidth, pixelLine);
                }
            }
            // Graphic End Lines
            int margin = 10;
            // The axis indicator is an L of two 20 pixel lines at the lower-left corner, labelled
            // with the axis names set by ViewDiretc.
            graphic.DrawString(axisYName, font, brushPixelColor, margin, pixelHeight - 35 - margin);
            graphic.DrawLine(penPixelColor, margin, pixelHeight - 20 - margin, margin, pixelHeight - margin);
            graphic.DrawString(axisXName, font, brushPixelColor, 20 + margin, pixelHeight - 15 - margin);
            graphic.DrawLine(penPixelColor, margin, pixelHeight - margin, 20 + margin, pixelHeight - margin);
            penPixelColor.Dispose(); pen.Dispose(); brushPixelColor.Dispose(); font.Dispose();
        }

        /// <summary>Display idem shape.</summary>
        /// <param name="idem">Shape to draw.</param>
        /// <param name="graphic">Graphic where draw.</param>
        /// <param name="pointPrev">Last point of the previous line.</param>
        /// <param name="prevOrder">Order of the previous line.</param>
        private void DrawShape(ShapeItem idem, Graphics graphic, ref PointF? pointPrev, ref int prevOrder)
        {
            // Draws one shape from its cached screen Points; shapes that are not yet Visible, or
            // not axes, draw nothing. Lines rebuild their GraphicsPath on every paint, which the
            // hover hit-test in OnCanvasMouseMove uses, so a shape has no path before its first
            // paint.
            graphic.SmoothingMode = SmoothingMode.AntiAlias;
            if (idem.IsAxis)
            {
                if (idem.ShapeType == ShapeItem.ItemType.Line && idem.Visible)
                {
                    Pen colorPen = new Pen(idem.ColorItem, widthCommonLine * idem.WidthLine);
                    colorPen.LineJoin = LineJoin.Round;
                    Pen colred = new Pen(Color.Red, widthCommonLine);
                    if (idem.Points.Length > 1)
                    {
                        idem.Path = new GraphicsPath();
                        idem.Path.AddLines(idem.Points);
                        // Colour priority: a highlighted unselected line is red; a selected
                        // overlay uses a fixed colour, at least 11 pixels wide with round joins;
                        // the rest use their own colour and width.
                        if (idem.Highlighted && idem.Selected <= 0)
                        {
                            graphic.DrawPath(colred, idem.Path);
                        }
                        else if (idem.Selected > 0)
                        {
                            Color selectedColor = Color.FromArgb(192, 192, 192);
                            float _width = widthCommonLine * idem.WidthLine;
                            if (_width < 11)
                            {
                                _width = 11;
                            }
                            Pen colorPenSel = new Pen(selectedColor, _width);
                            colorPenSel.LineJoin = LineJoin.Round;
                            colorPenSel.Alignment = PenAlignment.Center;
                            colorPenSel.StartCap = LineCap.NoAnchor;
                            colorPenSel.EndCap = LineCap.NoAnchor;
                            graphic.DrawPath(colorPenSel, idem.Path);
                        }
                        else
                        {
                            graphic.DrawPath(colorPen, idem.Path);
                        }
                        // With ConnectLine, a line whose Order equals the previous drawn line's
                        // Order is joined from that line's last point to this one's first.
                        // pointPrev and prevOrder are passed by reference so the link carries
                        // across calls within one paint.
                        if (connectLine)
                        {
                            if (pointPrev != null && prevOrder == idem.Order)
                            {
                                graphic.DrawLine(colorPen, (PointF)pointPrev, idem.Points[0]);
                            }
                            pointPrev = idem.Points[idem.Points.Length - 1];
                            prevOrder = idem.Order;
                        }
                    }
                    else if (idem.Points.Length == 1)
                    {
                        // A single point is shown as a 2 pixel circle.
                        graphic.DrawEllipse(colorPen, idem.Points[0].X - 1, idem.Points[0].Y - 1, 2f, 2f);
                    }
                    colred.Dispose(); colorPen.Dispose();
                }
                if (idem.ShapeType == ShapeItem.ItemType.Stations && idem.Visible)
                {
                    Pen colorPen = new Pen(idem.ColorItem, widthCommonLine * idem.WidthLine);
                    // Points and CrossSections are index-aligned by every builder. The first and
                    // last stations are labelled before the loop, whether or not they are on
                    // screen.
                    int pointCount = idem.CrossSections.Count - 1;
                    double valueOffset = 50;
                    double _offsetX, _offsetY;
                    PointF pointTemp = idem.Points[0];
                    DrawStation(idem.CrossSections[0].Sta, idem.Points[0], colorPen, graphic);
                    PointF pointEnd = idem.Points[pointCount];
                    DrawStation(idem.CrossSections[pointCount].Sta, idem.Points[pointCount], colorPen, graphic);
                    for (int index = 0; index <= pointCount; index++)
                    {
                        // Stations more than 10 pixels outside the canvas are skipped entirely,
                        // including their labels.
                        if (idem.Points[index].X > -10 && idem.Points[index].X < panelCanvas.Width + 10 && idem.Points[index].Y > -10 && idem.Points[index].Y < panelCanvas.Height + 10)
                        {
                            bool isLineDrawn = false;
                            if (index < idem.AngleLists.Count)
                            {
                                if (idem.AngleLists[index] != null && idem.ShapeVisibility != ShapeItem.ItemView.Elevation)
                                {
                                    // The tick runs through the point with offset (L sin a, L cos
                                    // a), truncated to whole pixels: a = 0 with L = 5 gives a
                                    // vertical 10 pixel tick.
                                    double angleParth = idem.AngleLists[index].Value;
                                    double doubleAngle = 5;
                                    if (idem.UsedWidthWithColor && convCooor != null)
                                    {
                                        // With UsedWidthWithColor, one end uses RightWidth and the
                                        // other LeftWidth at the current scale; a zero length
                                        // falls back to 5 pixels.
                                        doubleAngle = convCooor.ConvertToScreenSpace(idem.CrossSections[index].RightWidth);
                                        if (doubleAngle == 0)
                                        {
                                            doubleAngle = 5;
                                        }
                                    }
                                    PointF pointB = new PointF((float)(int)(doubleAngle * Math.Sin(angleParth)), (float)(int)(doubleAngle * Math.Cos(angleParth)));
                                    PointF pointX = new PointF(idem.Points[index].X + pointB.X, idem.Points[index].Y + pointB.Y);
                                    if (idem.UsedWidthWithColor && idem.CrossSections[index].RightWidth != idem.CrossSections[index].LeftWidth)
                                    {
                                        if (convCooor != null)
                                        {
                                            doubleAngle = convCooor.ConvertToScreenSpace(idem.CrossSections[index].LeftWidth);
                                            if (doubleAngle == 0)
                                            {
                                                doubleAngle = 5;
                                            }
                                        }
                                        pointB = new PointF((float)(int)(doubleAngle * Math.Sin(angleParth)), (float)(int)(doubleAngle * Math.Cos(angleParth)));
                                    }
                                    PointF pointY = new PointF(idem.Points[index].X - pointB.X, idem.Points[index].Y - pointB.Y);
                                    graphic.DrawLine(colorPen, pointX, pointY);
                                    isLineDrawn = true;
                                }
                            }
                            // Stations without an angle, and every station of an elevation shape,
                            // are drawn as 4 pixel circles.
                            if (!isLineDrawn)
                            {
                                graphic.DrawEllipse(colorPen, idem.Points[index].X - 2, idem.Points[index].Y - 2, 4, 4);
                            }
                            // Intermediate labels need more than 50 pixels of distance from the
                            // last labelled station and from the end point, so labels do not
                            // overlap; a station 30 pixels after the previous label stays
                            // unlabelled. pointTemp advances only when a label is drawn.
                            _offsetX = (-valueOffset + Math.Sqrt(Math.Pow(pointTemp.X - idem.Points[index].X, 2) + Math.Pow(pointTemp.Y - idem.Points[index].Y, 2)));
                            _offsetY = (-valueOffset + Math.Sqrt(Math.Pow(pointEnd.X - idem.Points[index].X, 2) + Math.Pow(pointEnd.Y - idem.Points[index].Y, 2)));
                            if ((_offsetX > 0 || index == 0) && (_offsetY > 0 || index == pointCount))
                            {
                                pointTemp = new PointF(idem.Points[index].X, idem.Points[index].Y);
                                DrawStation(idem.CrossSections[index].Sta, idem.Points[index], colorPen, graphic);
                            }
                        }
                    }
                    colorPen.Dispose();
                }
            }
        }

        /// <summary>Draw text on point screen.</summary>
        /// <param name="station">Value station.</param>
        /// <param name="point">Point position.</param>
        /// <param name="pen">Pen color.</param>
        /// <param name="g">Graphic.</param>
        private void DrawStation(double station, PointF point, Pen pen, Graphics g)
        {
            // Station text is drawn in blue, 3 millimetres high, with its top-left corner at the
            // point.
            SolidBrush solidBrush = new SolidBrush(Color.Blue);
            Font font = new Font("Arial", 3, FontStyle.Regular, GraphicsUnit.Millimeter, 1);
            string s = FormatStation(station);
            // If the formatter returns null, whole numbers and values of magnitude 10 or more get
            // no decimals and the rest two, so 2.5 shows as 2.50 and 12.5 as 13.
            if (s == null) s = station % 1 == 0 || Math.Abs(station) >= 10 ? station.ToString("N0") : station.ToString("N2");
            g.DrawString(s, font, solidBrush, point);
            solidBrush.Dispose(); font.Dispose();
        }

        /// <summary>Create content display.</summary>
        /// <param name="graphics">Represents graphic where paint.</param>
        private void DrawContent(Graphics graphics)
        {
            // The paint order sets the layering: grid, terrain crosses, selected overlays, other
            // shapes, markers, hover dot, terrain rectangle, zone rectangle. Any exception from
            // the grid is swallowed so the rest still draws.
            try
            {
                convCooor.ConvertToScreenSpaceXyz(new RoadDataModel.Common.SpaceXYZ(0, 0, 0));
                DrawGrid(graphics);
            }
            catch { }

            // Terrain.
            if (visibleTerrain && terrain != null)
            {
                // Each terrain point is drawn as a small 5 pixel cross at its cached screen
                // position.
                Pen pen = new Pen(Color.LightGray, 1);
                foreach (PointF pixelPoint in terrain.Screen)
                {
                    graphics.DrawLine(pen, pixelPoint.X - 2, pixelPoint.Y, pixelPoint.X + 2, pixelPoint.Y);
                    graphics.DrawLine(pen, pixelPoint.X, pixelPoint.Y - 2, pixelPoint.X, pixelPoint.Y + 2);
                }
                pen.Dispose();
            }
            //==================End Terrain
            {
                // The connect-line state starts fresh on each paint.
                PointF? pointPrev = null;
                int prevOrder = -1;
                // Selected shapes are drawn first.
                foreach (ShapeItem idem in shapes)
                {
                    // Selected overlays are drawn first, so normal lines appear on top of them;
                    // the connect-line state carries from this loop into the next.
                    if (idem.Selected > 0)
                        DrawShape(idem, graphics, ref pointPrev, ref prevOrder);
                }
                foreach (ShapeItem idem in shapes)
                {
                    if (idem.Selected <= 0)
                        DrawShape(idem, graphics, ref pointPrev, ref prevOrder);
                }

                // Unnamed abutments, piers and circles are numbered by their position among
                // markers of the same type: A1, P1, M1 and so on. Free markers get no text.
                int abutmentCount = 0, pierCount = 0, circleCount = 0;
                foreach (Marker idem in markers)
                {
                    Pen pen = new Pen(idem.Color, widthCommonLine * idem.Width);
                    SolidBrush solidBrush = new SolidBrush(idem.Color);
                    if (idem.MarkerType == Marker.MarkerTypeEnum.Abutment)
                    {
                        graphics.DrawLine(pen, idem.ScreenXYStart, idem.ScreenXYEnd);
                        abutmentCount++;
                        string name = idem.Name != null ? idem.Name : "A" + abutmentCount.ToString();
                        graphics.DrawString(name, this.Font, solidBrush, idem.ScreenXYStart.X, idem.ScreenXYStart.Y);
                    }
                    else if (idem.MarkerType == Marker.MarkerTypeEnum.Pier)
                    {
                        graphics.DrawLine(pen, idem.ScreenXYStart, idem.ScreenXYEnd);
                        pierCount++;
                        string name = idem.Name != null ? idem.Name : "P" + pierCount.ToString();
                        graphics.DrawString(name, this.Font, solidBrush, idem.ScreenXYStart.X, idem.ScreenXYStart.Y);
                    }
                    else if (idem.MarkerType == Marker.MarkerTypeEnum.Circle)
                    {
                        // The circle radius is the marker's Length in pixels, and its label is
                        // placed at ScreenXYStart.
                        int lenght = Math.Abs((int)idem.Length);
                        graphics.DrawEllipse(pen, idem.ScreenXYCenter.X - lenght, idem.ScreenXYCenter.Y - lenght, 2 * lenght, 2 * lenght);
                        circleCount++;
                        string name = idem.Name != null ? idem.Name : "M" + circleCount.ToString();
                        graphics.DrawString(name, this.Font, solidBrush, idem.ScreenXYStart.X, idem.ScreenXYStart.Y);
                    }
                    else if (idem.MarkerType == Marker.MarkerTypeEnum.Free)
                    {
                        // Free markers are circles whose radius is the marker Width, 2 pixels for
                        // those from SetMarkerFree.
                        int iLength = idem.Width;
                        graphics.DrawEllipse(pen, idem.ScreenXYCenter.X - iLength, idem.ScreenXYCenter.Y - iLength, 2 * iLength, 2 * iLength);
                    }
                    pen.Dispose(); solidBrush.Dispose();
                }

                // The hover dot is skipped while its X holds the int.MaxValue marker for "no dot".
                if (visibleMarkDotAtMouse && markDotLocation.X != int.MaxValue)
                {
                    Pen penPixelColor = new Pen(Color.Red, 1);
                    graphics.DrawEllipse(penPixelColor, markDotLocation.X - 3, markDotLocation.Y - 3, 6, 6);
                    penPixelColor.Dispose();
                }

                if (visibleRectTerrain && terrainRectangle != null)
                {
                    // The four corners are converted on every paint, since ChangeMaxMinPixel does
                    // not cache them, and the first corner is repeated to close the outline.
                    PointF[] pixelSpace = new PointF[5];
                    pixelSpace[0] = convCooor.ConvertToScreenXY(terrainRectangle[0]);
                    pixelSpace[1] = convCooor.ConvertToScreenXY(terrainRectangle[1]);
                    pixelSpace[2] = convCooor.ConvertToScreenXY(terrainRectangle[2]);
                    pixelSpace[3] = convCooor.ConvertToScreenXY(terrainRectangle[3]);
                    pixelSpace[4] = convCooor.ConvertToScreenXY(terrainRectangle[0]);
                    Pen penTerrainColor = new Pen(Color.Green, 2);
                    graphics.DrawLines(penTerrainColor, pixelSpace);
                    penTerrainColor.Dispose();
                }

                // The dashed zone is drawn last so it stays visible over everything else.
                if (isSelectingZone)
                {
                    DrawZone(graphics);
                }
            }
        }

        /// <summary>Create draw on picturebox.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">The e PaintEventArgs.</param>
        private void OnCanvasPaint(object sender, PaintEventArgs e)
        {
            // Without a ConvCoord nothing is drawn and the panel shows only its background.
            if (convCooor != null)
            {
                // Draw on an image first and show that image on screen to reduce lag.
                Size size = base.ClientSize;
                // Drawing goes to an off-screen bitmap the size of this control's client area,
                // created to match the screen Graphics, and is then copied at (0, 0) in one step.
                Bitmap image = new Bitmap(size.Width, base.ClientSize.Height, e.Graphics);
                Graphics g = Graphics.FromImage(image);
                DrawContent(g);

                e.Graphics.DrawImageUnscaled(image, 0, 0);
                g.Dispose(); image.Dispose();
            }
        }
        //=========End Events=======

        /// <summary>Rotate the picture north at the specified angle.</summary>
        /// <param name="angleInRadian">Angle in radian.</param>
        public void RotateNorthPicture(double angleInRadian)
        {
            if (pictureBoxNorth.Visible)
            {
                // The image is drawn centred on a square as large as its diagonal plus one, so any
                // rotation fits: a 40 by 30 image needs a 51 pixel square. Nothing happens while
                // the arrow is hidden, for example in elevation.
                Bitmap imagePicture = Resources.Images.BViewRoad.North;
                Size sizeHeightMax = imagePicture.Size;
                float maxSquare = (float)Math.Truncate(Math.Sqrt(imagePicture.Size.Width * imagePicture.Size.Width + imagePicture.Size.Height * imagePicture.Size.Height) + 1);
                Bitmap bitmapRotation = new Bitmap((int)maxSquare, (int)maxSquare);
                Matrix matrixRotation = new Matrix();
                // The radians are converted to degrees for Matrix.RotateAt, and the rotation is
                // applied about the square's centre.
                angleInRadian = 180 * angleInRadian / Math.PI;
                matrixRotation.RotateAt((float)angleInRadian, new PointF(maxSquare / 2, maxSquare / 2));

                Graphics graphics = Graphics.FromImage(bitmapRotation);
                graphics.Transform = matrixRotation;
                graphics.DrawImage(imagePicture, (maxSquare - sizeHeightMax.Width) / 2, (maxSquare - sizeHeightMax.Height) / 2, sizeHeightMax.Width, sizeHeightMax.Height);
                pictureBoxNorth.Image = bitmapRotation;
                imagePicture.Dispose();
                graphics.Dispose();
                matrixRotation.Dispose();
            }
        }

        /// <summary>Add list point land for create grid land.</summary>
        /// <param name="_roadName">Road name.</param>
        /// <param name="_roadID">Road id.</param>
        /// <param name="_alignName">Alignment name.</param>
        /// <param name="_alignID">Alignment id.</param>
        /// <param name="_listSpaceXYZ">Points land.</param>
        /// <param name="_viewDirection">Represents screen view direction.</param>
        public void SetListSpaceXYZ(string _roadName, int _roadID, string _alignName, int _alignID, List<RoadDataModel.Common.SpaceXYZ> _listSpaceXYZ, ViewDirection _viewDirection)
        {
            // At least two points are needed. Each call takes a new shapeOrder, so ConnectLine
            // never joins lines from different calls.
            IsValid(_listSpaceXYZ);
            if (_listSpaceXYZ.Count > 1)
            {
                shapeOrder++;
                bool visibleLineName = true;
                CreateLine(_roadName, _roadID, _alignName, _alignID, shapeOrder, visibleLineName, _listSpaceXYZ, _viewDirection);
                // The view is refitted, converted and coloured before the repaint, in the order
                // painting needs.
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                ApplyDefaultColors();
                Refresh();
            }
        }

        /// <summary>Add list point land for create grid land.</summary>
        /// <param name="_listSpaceXYZ">Represents list point land.</param>
        /// <param name="_viewDirection">Represents screen view direction.</param>
        public void SetListSpaceXYZ(List<RoadDataModel.Common.SpaceXYZ> _listSpaceXYZ, ViewDirection _viewDirection)
        {
            // Anonymous version: id -1 and empty names, so ApplyDefaultColors picks the colour.
            IsValid(_listSpaceXYZ);
            if (_listSpaceXYZ.Count > 1)
            {
                string roadName = string.Empty;
                int roadId = -1;
                string alignName = string.Empty;
                int alignId = -1;
                shapeOrder++;
                bool visibleLineName = true;
                CreateLine(roadName, roadId, alignName, alignId, shapeOrder, visibleLineName, _listSpaceXYZ, _viewDirection);
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                ApplyDefaultColors();
                Refresh();
            }
        }

        /// <summary>Add list point land for create grid land.</summary>
        /// <param name="_listsSpaceXYZ">A list point land.</param>
        /// <param name="visibleLineName">If true view line name.</param>
        /// <param name="_viewDirection">Represents screen view direction.</param>
        public void SetListsSpaceXYZ(List<List<RoadDataModel.Common.SpaceXYZ>> _listsSpaceXYZ, bool visibleLineName, ViewDirection _viewDirection)
        {
            // All parts share one shapeOrder, so with ConnectLine consecutive parts are joined end
            // to start.
            IsValid(_listsSpaceXYZ);
            if (_listsSpaceXYZ.Count > 0)
            {
                string roadName = string.Empty;
                int roadId = -1;
                string alignName = string.Empty;
                int alignId = -1;
                shapeOrder++;
                int partIndex = 0;
                foreach (List<RoadDataModel.Common.SpaceXYZ> idemXyz in _listsSpaceXYZ)
                {
                    if (_listsSpaceXYZ.Count > 0)
                    {
                        string partName = null;
                        bool hasPartName = false;
                        // A part is named after its first point carrying a horizontal part name in
                        // plan, or a vertical part name in elevation.
                        if (_viewDirection == ViewDirection.plane)
                        {
                            foreach (RoadDataModel.Common.SpaceXYZ spaceXyz in idemXyz)
                            {
                                if (spaceXyz != null && spaceXyz.HorizontalPartName != null && spaceXyz.HorizontalPartName != string.Empty)
                                {
                                    hasPartName = true;
                                    partName = spaceXyz.HorizontalPartName;
                                    break;
                                }
                            }
                        }
                        else if (_viewDirection == ViewDirection.elevation)
                        {
                            foreach (RoadDataModel.Common.SpaceXYZ spaceXyz in idemXyz)
                            {
                                if (spaceXyz != null && spaceXyz.VerticalPartName != null && spaceXyz.VerticalPartName != string.Empty)
                                {
                                    hasPartName = true;
                                    partName = spaceXyz.VerticalPartName;
                                    break;
                                }
                            }
                        }
                        // Named parts are numbered by how many named parts came before: parts
                        // named A, unnamed and A give "A 1", an empty name and "A 2".
                        if (hasPartName)
                        {
                            partIndex++;
                            alignName = partName + " " + partIndex.ToString("N0");
                        }
                        else
                        {
                            alignName = string.Empty;
                        }
                        CreateLine(roadName, roadId, alignName, alignId, shapeOrder, visibleLineName, idemXyz, _viewDirection);
                    }
                }
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                ApplyDefaultColors();
                Refresh();
            }
        }

        /// <summary>Add idem display.</summary>
        /// <param name="_listSpaceXYZ">The list idem shape.</param>
        /// <param name="_viewDirection">Represents screen view direction.</param>
        public void SetListCrossSectionAsSpaceXYZ(List<RoadDataModel.Common.SpaceXYZ> _listSpaceXYZ, ViewDirection _viewDirection)
        {
            // Each non-null point becomes a cross section centred on it. The station is parsed
            // from the point's Name using the current culture, and is 0 when the name is not a
            // number.
            IsValid(_listSpaceXYZ);
            if (_listSpaceXYZ.Count > 1)
            {
                string roadName = string.Empty;
                int roadId = -1;
                string alignName = string.Empty;
                int alignId = -1;
                BindingList<RoadDataModel.Road.CrossSection> listCrossSection = new BindingList<RoadDataModel.Road.CrossSection>();
                RoadDataModel.Road.CrossSection idemCrossSection;
                //Convert SpaceXyz In CrossSection
                double _sta;
                foreach (RoadDataModel.Common.SpaceXYZ _Xyz in _listSpaceXYZ)
                {
                    if (_Xyz != null)
                    {
                        idemCrossSection = new RoadDataModel.Road.CrossSection();
                        idemCrossSection.CenterPoint = _Xyz;
                        if (Double.TryParse(_Xyz.Name, out _sta))
                        {
                            idemCrossSection.Sta = _sta;
                        }
                        else
                        {
                            idemCrossSection.Sta = 0;
                        }
                        listCrossSection.Add(idemCrossSection);
                    }
                }
                // CreateCrossSections uses CenterPoint, so the Stations shape sits exactly on the
                // given points.
                CreateCrossSections(roadName, roadId, alignName, alignId, listCrossSection, _viewDirection);
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                ApplyDefaultColors();
                Refresh();
            }
        }

        /// <summary>Add idem display.</summary>
        /// <param name="_listCrossSection">The list of cross sections.</param>
        /// <param name="_viewDirection">Represents screen view direction.</param>
        public void SetListCrossSection(BindingList<RoadDataModel.Road.CrossSection> _listCrossSection, ViewDirection _viewDirection)
        {
            // Needs more than one section; the sections are used as given, positioned by their
            // CenterPoint.
            if (_listCrossSection.Count > 1)
            {
                string roadName = string.Empty;
                int roadId = -1;
                string alignName = string.Empty;
                int alignId = -1;

                CreateCrossSections(roadName, roadId, alignName, alignId, _listCrossSection, _viewDirection);
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                ApplyDefaultColors();
                Refresh();
            }
        }

        /// <summary>Add part alignment for create graphics.</summary>
        /// <param name="_roadName">Name road.</param>
        /// <param name="_roadID">id road.</param>
        /// <param name="_alignID">id alignment.</param>
        /// <param name="_alignmentPart">The alignment part.</param>
        public void SetAlignmentPart(string _roadName, int _roadID, int _alignID, RoadDataModel.Road.AlignmentPart _alignmentPart)
        {
            // CreateAlignmentPart already fits and converts; this adds the colouring and the
            // repaint.
            CreateAlignmentPart(_roadName, _roadID, _alignID, _alignmentPart);
            ApplyDefaultColors();
            Refresh();
        }

        /// <summary>Add part alignment for create graphics.</summary>
        /// <param name="_alignmentPart">The alignment part.</param>
        public void SetAlignmentPart(RoadDataModel.Road.AlignmentPart _alignmentPart)
        {
            // With id -1, the part's shapes are recoloured by ApplyDefaultColors, and the road
            // name stays null.
            string roadName = null;
            int roadId = -1;
            int alignId = -1;
            CreateAlignmentPart(roadName, roadId, alignId, _alignmentPart);
            ApplyDefaultColors();
            Refresh();
        }

        /// <summary>Add alignment for create graphics.</summary>
        /// <param name="_roadName">Name road/</param>
        /// <param name="_roadID">id road.</param>
        /// <param name="_alignID">id alignment.</param>
        /// <param name="_alignment">The alignment owned by road.</param>
        public void SetAlignment(string _roadName, int _roadID, int _alignID, RoadDataModel.Road.Alignment _alignment)
        {
            // CreateAlignment fits and converts the view; this adds the colouring and the repaint.
            CreateAlignment(_roadName, _roadID, _alignID, _alignment);
            ApplyDefaultColors();
            Refresh();
        }

        /// <summary>Add roads for create graphics.</summary>
        /// <param name="_roads">Roads to display.</param>
        /// <param name="listTrimDesc">Trim descriptors whose alignment parts are displayed.</param>
        public void SetRoads(List<RoadDataModel.Road.RoadDefinition> _roads, List<RoadDataModel.Road.TrimDescriptor> listTrimDesc)
        {
            // Replaces all shapes: first the roads, then the alignment part of each trim
            // descriptor that has one. Each part refits the view again. Markers and terrain are
            // kept.
            ClearData();
            roads = _roads;
            CreateRoads();
            if (listTrimDesc != null)
            {
                foreach (RoadDataModel.Road.TrimDescriptor td in listTrimDesc)
                {
                    if (td.AlignmentPart != null)
                    {
                        CreateAlignmentPart(string.Empty, td.RoadId, td.AlignmentId, td.AlignmentPart);
                    }
                }
            }
            ApplyDefaultColors();
            Refresh();
        }

        /// <summary>Represents the parameters roads.</summary>
        /// <param name="_roads">Represents definitions of all road in project.</param>
        public void SetRoads(List<RoadDataModel.Road.RoadDefinition> _roads)
        {
            // Same as the other overload, without trim parts.
            ClearData();
            roads = _roads;
            CreateRoads();
            ApplyDefaultColors();
            Refresh();
        }

        /// <summary>Reset shapes of view.</summary>
        public void ClearData()
        {
            // Only shapes are removed; markers, terrain, the terrain rectangle and the current
            // ConvCoord stay until replaced.
            shapes.Clear();
        }

        /// <summary>Display the trimmed alignment parts as selection.</summary>
        /// <param name="listTrimDesc">Represents list of description road.</param>
        public void SelectAligmentPart(List<RoadDataModel.Road.TrimDescriptor> listTrimDesc)
        {
            // Is not default value listTrimDesc.
            if (roads != null && listTrimDesc != null && listTrimDesc.Count > 0)
            {
                // Adds a highlighted overlay for each trim descriptor whose station range lies
                // inside its alignment, or inside the descriptor's own alignment part when that
                // part covers the range. Each overlay gets the next selectorId, so
                // ClearSelector(id) can remove it alone. Only screen points are recomputed; the
                // fitted window is kept.
                int roadId;
                int alignId;
                double startLength;
                double endLength;
                double _startLength;
                double _endLength;
                RoadDataModel.Road.Alignment alignMain;
                List<RoadDataModel.Common.SpaceXYZ> listAlignmentPart;
                string tempAlignName, _stringA, _stringB;
                // Create aligment part for trim in road view.
                foreach (RoadDataModel.Road.TrimDescriptor trimDesc in listTrimDesc)
                {
                    // The descriptor's road and alignment ids are used directly as indexes into
                    // roads and its alignments.
                    roadId = trimDesc.RoadId;
                    alignId = trimDesc.AlignmentId;
                    startLength = (double)trimDesc.StartLength;
                    endLength = (double)trimDesc.EndLength;

                    if (roadId <= roads.Count && alignId <= roads[roadId].Alignments.Count)
                    {
                        // The allowed range defaults to the whole alignment, from Start to Start +
                        // Length.
                        _startLength = ((BaseAlignment)roads[roadId].Alignments[alignId]).Start;
                        _endLength = ((BaseAlignment)roads[roadId].Alignments[alignId]).Length + _startLength;
                        // When the descriptor's own part covers the requested range, the part's
                        // start and end become the allowed range instead.
                        if (trimDesc.AlignmentPart != null && startLength >= ((BaseAlignment)trimDesc.AlignmentPart).Start && endLength <= trimDesc.AlignmentPart.End)
                        {
                            _startLength = ((BaseAlignment)trimDesc.AlignmentPart).Start;
                            _endLength = trimDesc.AlignmentPart.End;
                        }
                        if (startLength >= _startLength && endLength <= _endLength)
                        {
                            alignMain = roads[roadId].Alignments[alignId];
                            listAlignmentPart = null;
                            // The points come from the part in that case, otherwise from the whole
                            // alignment, in both cases between StartLength and EndLength.
                            if (trimDesc.AlignmentPart != null && startLength >= ((BaseAlignment)trimDesc.AlignmentPart).Start && endLength <= trimDesc.AlignmentPart.End)
                            {
                                listAlignmentPart = ((BaseAlignment)trimDesc.AlignmentPart).GetMainAlignmentPoints((double)trimDesc.StartLength, (double)trimDesc.EndLength);
                            }
                            else
                            {
                                listAlignmentPart = ((BaseAlignment)roads[roadId].Alignments[alignId]).GetMainAlignmentPoints((double)trimDesc.StartLength, (double)trimDesc.EndLength);
                            }
                            tempAlignName = alignMain.Name;
                            if (tempAlignName == null || tempAlignName == string.Empty)
                            {
                                tempAlignName = Resources.Strings.BViewRoad.ViewRoadTrim;
                            }
                            // The label appends the formatted station range in parentheses when
                            // both ends format.
                            _stringA = FormatStation((double)trimDesc.StartLength);
                            _stringB = FormatStation((double)trimDesc.EndLength);
                            if (_stringA != null && _stringB != null)
                            {
                                tempAlignName += " ( " + _stringA + " - " + _stringB + " )";
                            }
                            string roadName = roads[roadId].Name;
                            if (roadName == null)
                            {
                                roadName = string.Empty;
                            }
                            ShapeItem item = new ShapeItem(roadId, roadName, alignId, tempAlignName, ShapeItem.ItemType.Line);
                            // The overlay copies the colour of the first shape with the same road
                            // and alignment ids. ChangeMaxMinPixel then gives selected shapes the
                            // selection colour and width.
                            foreach (ShapeItem idem in shapes)
                            {
                                if (alignId == idem.AlignmentID && roadId == idem.RoadID)
                                {
                                    item.ColorItem = idem.ColorItem;
                                    break;
                                }
                            }
                            item.WidthLine = 3;
                            // Every overlay gets its own increasing id, which is also what makes
                            // it count as selected (Selected > 0).
                            selectorId++;
                            item.Selected = selectorId;
                            item.LandXyz = listAlignmentPart;
                            item.LandMax = GetExtremePoint(item.LandXyz, true);
                            item.LandMin = GetExtremePoint(item.LandXyz, false);
                            shapes.Add(item);
                        }
                    }
                }
                // Graphics.
                ChangeMaxMinPixel(RefreshMode.Selection);
                panelCanvas.Invalidate();
                panelLegendAbove.Refresh();
            }
        }

        /// <summary>Select to clear idem selector.</summary>
        /// <param name="clearID">All idem not has id then be cleared.</param>
        public void ClearSelector(int clearID)
        {
            // Walks backwards so that RemoveAt does not shift entries still to be checked.
            if (shapes != null)
            {
                int idemCount = shapes.Count;
                while (idemCount > 0)
                {
                    idemCount--;
                    if (shapes[idemCount].Selected == clearID)
                    {
                        shapes.RemoveAt(idemCount);
                    }
                }
                panelCanvas.Invalidate();
            }
        }

        /// <summary>Select to clear idem selector.</summary>
        public void ClearSelector()
        {
            // Removes every overlay; normal shapes keep Selected at -1 and stay.
            if (shapes != null)
            {
                int idemCount = shapes.Count;
                while (idemCount > 0)
                {
                    idemCount--;
                    if (shapes[idemCount].Selected > 0)
                    {
                        shapes.RemoveAt(idemCount);
                    }
                }
                panelCanvas.Invalidate();
            }
        }

        /// <summary>Marker display on view. Search mark by id and select do display.</summary>
        /// <param name="markerName">Mark name.</param>
        /// <param name="station">Mark station.</param>
        /// <param name="angleType">Type of angle.</param>
        /// <param name="angleDegree">Value angle skew or angle azimunt.</param>
        /// <param name="lengthLeft">Minimum to length left.</param>
        /// <param name="lengthRight">Maximum to length right.</param>
        /// <param name="alignmentPart">Alignment display.</param>
        /// <param name="viewDirection">Type view direction.</param>
        /// <param name="markerType">Marker type paint.</param>
        public int? SetRoadMarker(string markerName, double station, Marker.AngleType angleType, double angleDegree, double? lengthLeft, double? lengthRight, RoadDataModel.Road.AlignmentPart alignmentPart, ViewDirection viewDirection, Marker.MarkerTypeEnum markerType)
        {
            // The single angle is routed by type, to azimuth or to skew. None and the combined
            // type leave both at 0.
            double azimunt = 0, skewAngle = 0;
            if (angleType == Marker.AngleType.Azimunth)
            {
                azimunt = angleDegree;
            }
            else if (angleType == Marker.AngleType.SkewAngle)
            {
                skewAngle = angleDegree;
            }
            int? result = SetRoadMarkerFor(markerName, station, azimunt, skewAngle, angleType, lengthLeft, lengthRight, alignmentPart, viewDirection, markerType);
            return result;
        }

        /// <summary>Marker display on view. Search mark by id and select do display.</summary>
        /// <param name="markerName">Mark name.</param>
        /// <param name="station">Mark station.</param>
        /// <param name="skewAngleDegree">Value angle skew in degrees.</param>
        /// <param name="alignmentPart">Alignment display.</param>
        /// <param name="viewDirection">Type view direction.</param>
        /// <param name="markerType">Marker type paint.</param>
        public int? SetRoadMarker(string markerName, double station, double skewAngleDegree, RoadDataModel.Road.AlignmentPart alignmentPart, ViewDirection viewDirection, Marker.MarkerTypeEnum markerType)
        {
            // Skew-only overload: no explicit lengths are given, so the default pixel length for
            // the marker type is used.
            Marker.AngleType angleType = Marker.AngleType.SkewAngle;
            double azimunt = 0;
            double? lengthLeft = null;
            int? result = SetRoadMarkerFor(markerName, station, azimunt, skewAngleDegree, angleType, lengthLeft, null, alignmentPart, viewDirection, markerType);
            return result;
        }

        /// <summary>Marker display on view. Search mark by id and select do display.</summary>
        /// <param name="markerName">Mark name.</param>
        /// <param name="station">Mark station.</param>
        /// <param name="alignmentPart">Alignment display.</param>
        /// <param name="viewDirection">Type view direction.</param>
        /// <param name="markerType">Marker type paint.</param>
        public int? SetRoadMarker(string markerName, double station, RoadDataModel.Road.AlignmentPart alignmentPart, ViewDirection viewDirection, Marker.MarkerTypeEnum markerType)
        {
            // No angle is given, so the rotation is 0 and the marker line runs vertically on
            // screen.
            Marker.AngleType angleType = Marker.AngleType.None;
            double azimunt = 0, skewAngle = 0;
            double? lengthLeft = null;

            int? result = SetRoadMarkerFor(markerName, station, skewAngle, azimunt, angleType, lengthLeft, null, alignmentPart, viewDirection, markerType);
            return result;
        }

        /// <summary>Set marker free for display in virtual scree.</summary>
        /// <param name="localizate">Position in virtual scree.</param>
        /// <returns>Mark Id.</returns>
        public int? SetMarkerFree(RoadDataModel.Common.SpaceXYZ localizate)
        {
            // Adds a free marker at a land point. Its three land points are the same point, and
            // the start and end screen points stay at (0, 0). The name records the screen position
            // at creation and is not updated after zooming. Returns the new id, or null before any
            // view exists.
            if (convCooor == null)
            {
                return null;
            }
            Marker marker = new Marker();
            marker.Width = 2;
            marker.Station = marker.Length = marker.Azimunt = marker.SkewAngle = marker.AngleTangent = 0;

            marker.Color = Color.Green;
            marker.ViewDirection = ViewDirection.plane;
            marker.MarkerType = Marker.MarkerTypeEnum.Free;

            marker.SpaceXYZCenter = localizate;
            marker.SpaceXYZStart = marker.SpaceXYZEnd = localizate;
            marker.ScreenXYCenter = convCooor.ConvertToScreenXY(localizate);
            marker.ScreenXYStart = marker.ScreenXYEnd = new PointF();
            marker.Name = "PointF ( " + marker.ScreenXYCenter.X.ToString() + ", " + marker.ScreenXYCenter.Y.ToString() + " )";

            // Ids come from a counter shared with road markers, so ids are not reused.
            markerId++;
            marker.Id = markerId;
            markers.Add(marker);

            return markerId;
        }

        /// <summary>Calculate and reuse value for display mark.</summary>
        /// <param name="markerName">Mark name.</param>
        /// <param name="station">Value station.</param>
        /// <param name="azimunt">Value angle Azimunt.</param>
        /// <param name="skewAngleDegree">Value angle Skew.</param>
        /// <param name="angleType">Type mark angle.</param>
        /// <param name="lengthLeft">Minimum to length left.</param>
        /// <param name="lengthRight">Maximum to length right.</param>
        /// <param name="alignmentPart">Alignment display.</param>
        /// <param name="viewDirection">Type view direction.</param>
        /// <param name="markerType">Type paint.</param>
        private int? SetRoadMarkerFor(string markerName, double station, double azimunt, double skewAngleDegree, Marker.AngleType angleType, double? lengthLeft, double? lengthRight, RoadDataModel.Road.AlignmentPart alignmentPart, ViewDirection viewDirection, Marker.MarkerTypeEnum markerType)
        {
            // Places a marker line across the alignment part at a station. A ConvCoord must exist,
            // the station must lie within Start..Start + Length after rounding to DoubleRoundValue
            // places, and the point must exist; otherwise null is returned and nothing is added.
            if (convCooor == null)
            {
                return null;
            }
            double _station = Math.Round(station, RoadDataModel.Common.Constants.DoubleRoundValue);
            if (Math.Round(_station, RoadDataModel.Common.Constants.DoubleRoundValue) >= Math.Round(((BaseAlignment)alignmentPart).Start, RoadDataModel.Common.Constants.DoubleRoundValue) &&
                Math.Round(_station, RoadDataModel.Common.Constants.DoubleRoundValue) <= Math.Round(((BaseAlignment)alignmentPart).Start + ((BaseAlignment)alignmentPart).Length, RoadDataModel.Common.Constants.DoubleRoundValue))
            {
                PointF point = new PointF();
                double rotationRadHorizontal = 0, rotationRadSkew = 0;
                // The default tangent parameters {0, 1, 1} give a tangent angle of -atan(0 / 1) =
                // 0 when no segment supplies one.
                double[] arrayParameters = new double[] { 0, 1, 1 };
                RoadDataModel.Common.SpaceXYZ spaceXyz = ((BaseAlignment)alignmentPart).GetPointAtLength(_station, null);
                if (spaceXyz != null)
                {
                    if (viewDirection == ViewDirection.plane && spaceXyz.HorizontalSegment != null)
                    {
                        // In plan, the screen point and the tangent come from the horizontal
                        // segment. Without one, the point stays at (0, 0).
                        point = convCooor.ConvertToScreenXY(spaceXyz);
                        arrayParameters = ((IElement)spaceXyz.HorizontalSegment).GetTangentParameters(spaceXyz);
                    }
                    else if (viewDirection == ViewDirection.elevation)
                    {
                        if (((TemporaryXYZ)spaceXyz).Z != null && spaceXyz.VerticalSegment != null)
                        {
                            // In elevation the center becomes (station, Z), matching the elevation
                            // shapes. Without Z or a vertical segment, the screen point stays at
                            // (0, 0).
                            spaceXyz = new RoadDataModel.Common.SpaceXYZ(_station, ((TemporaryXYZ)spaceXyz).Z.Value, 0);
                            point = convCooor.ConvertToScreenXY(spaceXyz);
                            arrayParameters = ((IElement)spaceXyz.VerticalSegment).GetTangentParameters(spaceXyz);
                        }
                    }
                    if (angleType == Marker.AngleType.SkewAngle)
                    {
                        // For skew markers the rotation is the skew, negated and converted from
                        // degrees using 3.14, plus the tangent angle. Azimuth markers use the
                        // azimuth alone.
                        rotationRadHorizontal = -3.14 * skewAngleDegree / 180;
                        if (arrayParameters != null && arrayParameters.Length > 0)
                        {
                            rotationRadSkew = -Math.Atan(arrayParameters[0] / arrayParameters[1]);
                        }
                    }
                    else if (angleType == Marker.AngleType.Azimunth)
                    {
                        rotationRadHorizontal = -3.14 * azimunt / 180;
                        rotationRadSkew = 0;
                    }
                    // The defaults are 35 pixels, red, width 5, used for Abutment, None and Free;
                    // Pier, Trim and Circle override them.
                    int lineLength = 35, lineWidth = 5;
                    Color color = Color.Red;
                    if (markerType == Marker.MarkerTypeEnum.Pier)
                    {
                        lineLength = 25;
                        color = Color.FromArgb(0, 102, 0);
                        lineWidth = 3;
                    }
                    if (markerType == Marker.MarkerTypeEnum.Trim)
                    {
                        lineLength = 20;
                        color = Color.Green;
                        lineWidth = 2;
                    }
                    if (markerType == Marker.MarkerTypeEnum.Circle)
                    {
                        lineLength = 8;
                        color = Color.Red;
                        lineWidth = 2;
                    }
                    RoadDataModel.Common.SpaceXYZ pointStart, pointEnd;
                    if (lengthLeft == null || lengthRight == null || lengthLeft <= 0 || lengthRight <= 0)
                    {
                        // Without two positive lengths, each half is lineLength pixels converted
                        // to land on both axes. At 2 pixels per unit, 35 pixels gives (17.5,
                        // -17.5), the Y sign coming from the flipped screen axis.
                        RoadDataModel.Common.SpaceXYZ beginLengthScreen = convCooor.ConvertToLandXyz(new PointF(lineLength, lineLength));
                        RoadDataModel.Common.SpaceXYZ centerPoint = convCooor.ConvertToLandXyz(new PointF(0, 0));
                        pointStart = new RoadDataModel.Common.SpaceXYZ(((TemporaryXYZ)beginLengthScreen).X - ((TemporaryXYZ)centerPoint).X, ((TemporaryXYZ)beginLengthScreen).Y - ((TemporaryXYZ)centerPoint).Y, 0);

                        pointEnd = pointStart.Clone();
                    }
                    else
                    {
                        // With both lengths, lineLength becomes the pixel size of twice the larger
                        // length plus 1; this sets the stored Length and the invalidated area,
                        // while the ends use the land lengths directly.
                        double lengthSelected = Math.Max((double)lengthLeft, (double)lengthRight);
                        lengthSelected *= Math.Max(((TemporaryXYZ)convCooor.LandScale).X, ((TemporaryXYZ)convCooor.LandScale).Y);
                        lineLength = (int)(2 * lengthSelected + 1);

                        pointStart = new RoadDataModel.Common.SpaceXYZ((double)lengthLeft, -(double)lengthLeft, 0);
                        pointEnd = new RoadDataModel.Common.SpaceXYZ((double)lengthRight, -(double)lengthRight, 0);
                    }
                    // The ends are placed at center + (sin r * X, cos r * Y), and at r + pi for
                    // the other side. With r = 0 and the (17.5, -17.5) offsets above, the start
                    // lies 17.5 below the center and the end 17.5 above it, a vertical line.
                    RoadDataModel.Common.SpaceXYZ spaceXyzStart = new RoadDataModel.Common.SpaceXYZ(
                                                            Math.Sin(rotationRadSkew + rotationRadHorizontal) * ((TemporaryXYZ)pointEnd).X + ((TemporaryXYZ)spaceXyz).X,
                                                            Math.Cos(rotationRadSkew + rotationRadHorizontal) * ((TemporaryXYZ)pointEnd).Y + ((TemporaryXYZ)spaceXyz).Y, 0);
                    RoadDataModel.Common.SpaceXYZ spaceXyzEnd = new RoadDataModel.Common.SpaceXYZ(
                                                            Math.Sin(rotationRadSkew + Math.PI + rotationRadHorizontal) * ((TemporaryXYZ)pointStart).X + ((TemporaryXYZ)spaceXyz).X,
                                                            Math.Cos(rotationRadSkew + Math.PI + rotationRadHorizontal) * ((TemporaryXYZ)pointStart).Y + ((TemporaryXYZ)spaceXyz).Y, 0);
                    // for mouse select.
                    Marker marker = new Marker();
                    // The shared counter gives the marker its id, which is also the return value.
                    markerId++;

                    marker.Id = markerId;
                    marker.Name = markerName;
                    marker.Station = station;
                    marker.Length = lineLength;
                    marker.Color = color;
                    marker.Width = lineWidth;
                    marker.Azimunt = azimunt;
                    marker.SkewAngle = skewAngleDegree;
                    marker.ViewDirection = viewDirection;
                    marker.MarkerType = markerType;

                    marker.SpaceXYZCenter = spaceXyz;
                    marker.SpaceXYZStart = spaceXyzStart;
                    marker.SpaceXYZEnd = spaceXyzEnd;
                    marker.ScreenXYCenter = point;
                    // The screen ends are converted now so the marker draws before the next
                    // ChangeMaxMinPixel.
                    marker.ScreenXYStart = convCooor.ConvertToScreenXY(spaceXyzStart);
                    marker.ScreenXYEnd = convCooor.ConvertToScreenXY(spaceXyzEnd);
                    marker.AngleTangent = rotationRadSkew;
                    marker.Color = color;
                    markers.Add(marker);

                    // Only the area around the new marker is repainted: lineLength plus 8 pixels
                    // per name character in every direction from the center.
                    int widthMarker = markerName != null && markerName != string.Empty ? markerName.Length * 8 : 2;
                    lineLength += widthMarker;
                    Rectangle invalidate = new Rectangle((int)point.X - lineLength, (int)point.Y - lineLength, 2 * lineLength, 2 * lineLength);
                    panelCanvas.Invalidate(invalidate);
                    return markerId;
                }
            }
            return null;
        }

        /// <summary>Clear all markers.</summary>
        public void ClearMarket()
        {
            // Removes markers one at a time through ClearMarket(id) so that each repaints its own
            // area.
            if (markers != null)
            {
                while (markers.Count > 0)
                {
                    ClearMarket(markers[0].Id);
                }
            }
            // The above legend is repainted because its marker rows disappear.
            if (legendTop == legendType.above)
            {
                panelLegendAbove.Invalidate();
            }
        }

        /// <summary>Remove marker by id.</summary>
        /// <param name="_ID">Marker Id.</param>
        public void ClearMarket(int _ID)
        {
            if (markers != null)
            {
                // j ends one past the index of the first marker with this id; without a match
                // nothing changes.
                int j = 0;
                bool isFound = false;
                foreach (Marker marker in markers)
                {
                    j++;
                    if (marker != null && marker.Id == _ID)
                    {
                        isFound = true;
                        break;
                    }
                }
                if (isFound == false)
                    return;

                Marker item = markers[j - 1];

                // The repainted area mirrors the one invalidated when the marker was added, using
                // the stored Length and name.
                int widthMarker = item.Name != null && item.Name != string.Empty ? item.Name.Length * 8 : 2;
                int szLine = (int)item.Length + widthMarker;
                Rectangle invalidate = new Rectangle((int)(item.ScreenXYCenter.X - szLine), (int)(item.ScreenXYCenter.Y - szLine), 2 * szLine, 2 * szLine);
                panelCanvas.Invalidate(invalidate);
                markers.RemoveAt(j - 1);
            }
        }

        /// <summary>Display terrain rectange.</summary>
        /// <param name="leftBottom">Left bottom.</param>
        /// <param name="rightTop">Right top.</param>
        /// <param name="angleRad">Value angle.</param>
        public void TerrainSelectionRectangle(RoadDataModel.Common.SpaceXYZ leftBottom, RoadDataModel.Common.SpaceXYZ rightTop, double angleRad)
        {
            terrainRectangle = null;
            if (leftBottom != null && rightTop != null)
            {
                // The axis-aligned box from leftBottom to rightTop becomes four corners. The top
                // corners are then passed to GeomUtility.RoatatePoint with the bottom corners and
                // the angle pi/2 - angleRad. A null corner clears the rectangle without
                // repainting.
                RoadDataModel.Common.SpaceXYZ _leftBottom = leftBottom, _rightBottom = new RoadDataModel.Common.SpaceXYZ(
                   ((TemporaryXYZ)rightTop).X, ((TemporaryXYZ)leftBottom).Y, 0),
                     _leftTop = new RoadDataModel.Common.SpaceXYZ(((TemporaryXYZ)leftBottom).X,
                   ((TemporaryXYZ)rightTop).Y, 0), _rightTop = rightTop;

                angleRad = Math.PI / 2 - angleRad;
                _leftTop = RoadDataModel.Common.GeomUtility.RoatatePoint(_leftTop, _leftBottom, angleRad);
                _rightTop = RoadDataModel.Common.GeomUtility.RoatatePoint(_rightTop, _rightBottom, angleRad);
                // The corners are stored in outline order: left-bottom, right-bottom, right-top,
                // left-top, which DrawContent closes by repeating the first.
                terrainRectangle = new List<RoadDataModel.Common.SpaceXYZ>();
                terrainRectangle.Add(_leftBottom);
                terrainRectangle.Add(_rightBottom);
                terrainRectangle.Add(_rightTop);
                terrainRectangle.Add(_leftTop);
                // The view is refitted because a visible rectangle sets the extent in
                // ConvDataToViewGraph.
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Invalidate();
            }
        }

        /// <summary>Display point land in view.</summary>
        /// <param name="points">List point terrain.</param>
        public void ShowTerrain(List<RoadDataModel.Topography.TopographyPoint> points)
        {
            // Replaces the terrain points and their extent, then refits; a null or empty list
            // keeps the previous terrain. The terrain extent drives the fit only when no shapes
            // exist and VisibleTerrain is on.
            if (points != null && points.Count > 0)
            {
                terrain.Land.Clear();
                RoadDataModel.Common.SpaceXYZ spaceXyz;
                foreach (RoadDataModel.Topography.TopographyPoint point in points)
                {
                    spaceXyz = new RoadDataModel.Common.SpaceXYZ(point);
                    terrain.Land.Add(spaceXyz);
                }
                terrain.LandMax = GetExtremePoint(terrain.Land, true);
                terrain.LandMin = GetExtremePoint(terrain.Land, false);
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Invalidate();
            }
        }

        /// <summary>Clear points in terrain.</summary>
        public void ClearTerrain()
        {
            // Clears the points and the extent but keeps the current window; the next refit
            // ignores terrain.
            terrain.Land.Clear();
            terrain.Screen.Clear();
            terrain.LandMin = null;
            terrain.LandMax = null;
            panelCanvas.Invalidate();
        }

        /// <summary>Set more data in cross section display.</summary>
        /// <param name="W1">Width 1.</param>
        /// <param name="W2">Width 2.</param>
        /// <param name="S1">Slope 1.</param>
        /// <param name="S2">Slope 2.</param>
        /// <param name="offSet">Offset.</param>
        public void SetDataCrossSection(double W1, double W2, double S1, double S2, double offSet)
        {
            // Passes the five values unchanged to the cross-section box.
            displayCrossSection.SetDataCrossSection(W1, W2, S1, S2, offSet);
        }

        /// <summary>Recreate view and refresh.</summary>
        public void SetRefresh()
        {
            // Full rebuild: refit from all current data and recompute the screen points, but only
            // once a view exists.
            if (convCooor != null)
            {
                convCooor = ConvDataToViewGraph();
                ChangeMaxMinPixel(RefreshMode.All);
                panelCanvas.Invalidate();
            }
        }

        /// <summary>Recreate view cross section and refresh view after change alignment.</summary>
        /// <param name="_alignmentPart">New alignment part.</param>
        public void RefreshCrossSection(RoadDataModel.Road.AlignmentPart _alignmentPart)
        {
            if (shapes != null)
            {
                // Acts only when the view holds exactly a line followed by a Stations shape, as a
                // single SetAlignmentPart produces. The Stations shape is rebuilt from the part's
                // cross sections while the window stays as it was.
                if (shapes.Count == 2)
                {
                    if ((shapes[0].ShapeType == ShapeItem.ItemType.Line) &&
                        (shapes[1].ShapeType == ShapeItem.ItemType.Stations))
                    {
                        double _station;
                        foreach (ShapeItem idem in shapes)
                        {
                            if (idem.ShapeType == ShapeItem.ItemType.Stations)
                            {
                                RoadDataModel.Common.SpaceXYZ _Xyz = new RoadDataModel.Common.SpaceXYZ();
                                List<RoadDataModel.Common.SpaceXYZ> _listPoints = new List<RoadDataModel.Common.SpaceXYZ>();

                                BindingList<RoadDataModel.Road.CrossSection> _listCrossSection = new BindingList<RoadDataModel.Road.CrossSection>();
                                List<double?> _listAngle = new List<double?>();
                                double[] _parametersX = null;

                                foreach (RoadDataModel.Road.CrossSection _crossSection in _alignmentPart.CrossSections)
                                {
                                    _station = _crossSection.Sta;
                                    // Stations off the part are dropped together with their
                                    // sections, keeping points, sections and angles index-aligned.
                                    _Xyz = ((BaseAlignment)_alignmentPart).GetPointAtLength(_station, null);
                                    if (_Xyz != null)
                                    {
                                        _listCrossSection.Add(_crossSection);
                                        _listPoints.Add(_Xyz);
                                        if (_Xyz.HorizontalSegment != null)
                                        {
                                            _parametersX = ((IElement)_Xyz.HorizontalSegment).GetTangentParameters(_Xyz);
                                        }
                                        if (_parametersX != null && _parametersX.Length == 3)
                                        {
                                            _listAngle.Add(-Math.Atan(_parametersX[0] / _parametersX[1]));
                                        }
                                        else
                                        {
                                            _listAngle.Add(null);
                                        }
                                    }
                                }
                                idem.CrossSections = _listCrossSection;
                                idem.LandXyz = _listPoints;
                                idem.AngleLists = _listAngle;
                                idem.UsedWidthWithColor = true;
                                if (idem.LandXyz != null)
                                {
                                    idem.LandMax = GetExtremePoint(idem.LandXyz, true);
                                    idem.LandMin = GetExtremePoint(idem.LandXyz, false);
                                }
                                // The line shape is not rebuilt; only the screen points are
                                // recomputed before the repaint.
                                ChangeMaxMinPixel(RefreshMode.All);
                                Refresh();
                            }
                        }
                    }
                }
            }
        }

        /// <summary>Gets the number of station shapes.</summary>
        /// <returns>Count road.</returns>
        public int GetAlignmentCount()
        {
            if (shapes != null)
            {
                // Counts Stations shapes, one per alignment, part or cross-section set added; 0
                // without shapes.
                int iCount = shapes.Where(item => item.ShapeType == ShapeItem.ItemType.Stations).Count();
                return iCount;
            }
            return 0;
        }

        /// <summary>Display or hide cross section display.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnCrossSectionMenuClick(object sender, EventArgs e)
        {
            // The main-menu and context-menu check marks are kept in step in both directions.
            VisibleDisplayCrossSection = toolStripMenuItemCrossSection.Checked;
            crossSectionToolStripMenuItem.Checked = toolStripMenuItemCrossSection.Checked;
        }

        /// <summary>Display or hide cross section display.</summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">EventArgs.</param>
        private void OnCrossSectionContextClick(object sender, EventArgs e)
        {
            VisibleDisplayCrossSection = crossSectionToolStripMenuItem.Checked;
            toolStripMenuItemCrossSection.Checked = crossSectionToolStripMenuItem.Checked;
        }

        /// <summary>Clean up any resources being used.</summary>
        /// <param name="disposing">True if managed resources should be disposed.</param>
        protected override void Dispose(bool disposing)
        {
            // components holds the context menu created with it; the base call disposes the child
            // controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>Required method for Designer support.</summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BViewRoad));
            this.labelLandMinX = new System.Windows.Forms.Label();
            this.labelLandMaxX = new System.Windows.Forms.Label();
            this.pictureBoxNorth = new System.Windows.Forms.PictureBox();
            this.panelCanvas = new BViewRoad.CanvasControl();
            this.contextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.zoomInToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.zoomOutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.zoomAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.zoomAreaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showLegendToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.scaleProportionalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.crossSectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.panelLegendAbove = new BViewRoad.CanvasControl();
            this.pictureBoxLegendAbove = new System.Windows.Forms.PictureBox();
            this.panelLegend = new System.Windows.Forms.Panel();
            this.groupBoxLegend = new System.Windows.Forms.GroupBox();
            this.menuStrip = new System.Windows.Forms.MenuStrip();
            this.toolStripMenuItemView = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemZoomIn = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemZoomOut = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemZoomArea = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemZoomAll = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemShowLegendAbove = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemScaleProportional = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemCrossSection = new System.Windows.Forms.ToolStripMenuItem();
            this.labelX = new System.Windows.Forms.Label();
            this.labelY = new System.Windows.Forms.Label();
            this.labelShapeInfo = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxNorth)).BeginInit();
            this.panelCanvas.SuspendLayout();
            this.contextMenuStrip.SuspendLayout();
            this.panelLegendAbove.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxLegendAbove)).BeginInit();
            this.panelLegend.SuspendLayout();
            this.menuStrip.SuspendLayout();
            this.SuspendLayout();
            //
            // labelLandMinX
            //
            resources.ApplyResources(this.labelLandMinX, "labelLandMinX");
            this.labelLandMinX.Name = "labelLandMinX";
            //
            // labelLandMaxX
            //
            resources.ApplyResources(this.labelLandMaxX, "labelLandMaxX");
            this.labelLandMaxX.Name = "labelLandMaxX";
            //
            // pictureBoxNorth
            //
            this.pictureBoxNorth.BackColor = System.Drawing.Color.Transparent;
            this.pictureBoxNorth.Image = Resources.Images.BViewRoad.North;
            resources.ApplyResources(this.pictureBoxNorth, "pictureBoxNorth");
            this.pictureBoxNorth.Name = "pictureBoxNorth";
            this.pictureBoxNorth.TabStop = false;
            //
            // panelCanvas
            //
            this.panelCanvas.BackColor = System.Drawing.SystemColors.Window;
            this.panelCanvas.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelCanvas.ContextMenuStrip = this.contextMenuStrip;
            this.panelCanvas.Controls.Add(this.pictureBoxNorth);
            resources.ApplyResources(this.panelCanvas, "panelCanvas");
            this.panelCanvas.Name = "panelCanvas";
            //
            // contextMenuStrip
            //
            this.contextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.zoomInToolStripMenuItem,
            this.zoomOutToolStripMenuItem,
            this.zoomAllToolStripMenuItem,
            this.zoomAreaToolStripMenuItem,
            this.showLegendToolStripMenuItem,
            this.scaleProportionalToolStripMenuItem,
            this.crossSectionToolStripMenuItem});
            this.contextMenuStrip.Name = "contextMenuStrip";
            resources.ApplyResources(this.contextMenuStrip, "contextMenuStrip");
            this.contextMenuStrip.Click += new System.EventHandler(this.OnShowLegendClick);
            //
            // zoomInToolStripMenuItem
            //
            this.zoomInToolStripMenuItem.Name = "zoomInToolStripMenuItem";
            resources.ApplyResources(this.zoomInToolStripMenuItem, "zoomInToolStripMenuItem");
            this.zoomInToolStripMenuItem.Click += new System.EventHandler(this.OnZoomInClick);
            //
            // zoomOutToolStripMenuItem
            //
            this.zoomOutToolStripMenuItem.Name = "zoomOutToolStripMenuItem";
            resources.ApplyResources(this.zoomOutToolStripMenuItem, "zoomOutToolStripMenuItem");
            this.zoomOutToolStripMenuItem.Click += new System.EventHandler(this.OnZoomOutClick);
            //
            // zoomAllToolStripMenuItem
            //
            this.zoomAllToolStripMenuItem.Name = "zoomAllToolStripMenuItem";
            resources.ApplyResources(this.zoomAllToolStripMenuItem, "zoomAllToolStripMenuItem");
            this.zoomAllToolStripMenuItem.Click += new System.EventHandler(this.OnZoomAllClick);
            //
            // zoomAreaToolStripMenuItem
            //
            this.zoomAreaToolStripMenuItem.Name = "zoomAreaToolStripMenuItem";
            resources.ApplyResources(this.zoomAreaToolStripMenuItem, "zoomAreaToolStripMenuItem");
            //
            // showLegendToolStripMenuItem
            //
            this.showLegendToolStripMenuItem.Checked = true;
            this.showLegendToolStripMenuItem.CheckOnClick = true;
            this.showLegendToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.showLegendToolStripMenuItem.Name = "showLegendToolStripMenuItem";
            resources.ApplyResources(this.showLegendToolStripMenuItem, "showLegendToolStripMenuItem");
            this.showLegendToolStripMenuItem.Click += new System.EventHandler(this.OnShowLegendClick);
            //
            // scaleProportionalToolStripMenuItem
            //
            this.scaleProportionalToolStripMenuItem.Checked = true;
            this.scaleProportionalToolStripMenuItem.CheckOnClick = true;
            this.scaleProportionalToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.scaleProportionalToolStripMenuItem.Name = "scaleProportionalToolStripMenuItem";
            resources.ApplyResources(this.scaleProportionalToolStripMenuItem, "scaleProportionalToolStripMenuItem");
            this.scaleProportionalToolStripMenuItem.Click += new System.EventHandler(this.OnScaleProportionalContextClick);
            //
            // crossSectionToolStripMenuItem
            //
            this.crossSectionToolStripMenuItem.Checked = true;
            this.crossSectionToolStripMenuItem.CheckOnClick = true;
            this.crossSectionToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.crossSectionToolStripMenuItem.Name = "crossSectionToolStripMenuItem";
            resources.ApplyResources(this.crossSectionToolStripMenuItem, "crossSectionToolStripMenuItem");
            this.crossSectionToolStripMenuItem.Click += new System.EventHandler(this.OnCrossSectionContextClick);
            //
            // panelLegendAbove
            //
            resources.ApplyResources(this.panelLegendAbove, "panelLegendAbove");
            this.panelLegendAbove.BackColor = System.Drawing.SystemColors.Window;
            this.panelLegendAbove.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelLegendAbove.Controls.Add(this.pictureBoxLegendAbove);
            this.panelLegendAbove.Name = "panelLegendAbove";
            //
            // pictureBoxLegendAbove
            //
            resources.ApplyResources(this.pictureBoxLegendAbove, "pictureBoxLegendAbove");
            this.pictureBoxLegendAbove.Name = "pictureBoxLegendAbove";
            this.pictureBoxLegendAbove.TabStop = false;
            //
            // panelLegend
            //
            this.panelLegend.Controls.Add(this.groupBoxLegend);
            resources.ApplyResources(this.panelLegend, "panelLegend");
            this.panelLegend.Name = "panelLegend";
            //
            // groupBoxLegend
            //
            resources.ApplyResources(this.groupBoxLegend, "groupBoxLegend");
            this.groupBoxLegend.Name = "groupBoxLegend";
            this.groupBoxLegend.TabStop = false;
            //
            // menuStrip
            //
            this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemView});
            resources.ApplyResources(this.menuStrip, "menuStrip");
            this.menuStrip.Name = "menuStrip";
            //
            // toolStripMenuItemView
            //
            this.toolStripMenuItemView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemZoomIn,
            this.toolStripMenuItemZoomOut,
            this.toolStripMenuItemZoomArea,
            this.toolStripMenuItemZoomAll,
            this.toolStripMenuItemShowLegendAbove,
            this.toolStripMenuItemScaleProportional,
            this.toolStripMenuItemCrossSection});
            resources.ApplyResources(this.toolStripMenuItemView, "toolStripMenuItemView");
            this.toolStripMenuItemView.Name = "toolStripMenuItemView";
            //
            // toolStripMenuItemZoomIn
            //
            this.toolStripMenuItemZoomIn.Name = "toolStripMenuItemZoomIn";
            resources.ApplyResources(this.toolStripMenuItemZoomIn, "toolStripMenuItemZoomIn");
            this.toolStripMenuItemZoomIn.Click += new System.EventHandler(this.OnZoomInClick);
            //
            // toolStripMenuItemZoomOut
            //
            this.toolStripMenuItemZoomOut.Name = "toolStripMenuItemZoomOut";
            resources.ApplyResources(this.toolStripMenuItemZoomOut, "toolStripMenuItemZoomOut");
            this.toolStripMenuItemZoomOut.Click += new System.EventHandler(this.OnZoomOutClick);
            //
            // toolStripMenuItemZoomArea
            //
            this.toolStripMenuItemZoomArea.Name = "toolStripMenuItemZoomArea";
            resources.ApplyResources(this.toolStripMenuItemZoomArea, "toolStripMenuItemZoomArea");
            //
            // toolStripMenuItemZoomAll
            //
            this.toolStripMenuItemZoomAll.Name = "toolStripMenuItemZoomAll";
            resources.ApplyResources(this.toolStripMenuItemZoomAll, "toolStripMenuItemZoomAll");
            this.toolStripMenuItemZoomAll.Click += new System.EventHandler(this.OnZoomAllClick);
            //
            // toolStripMenuItemShowLegendAbove
            //
            this.toolStripMenuItemShowLegendAbove.Checked = true;
            this.toolStripMenuItemShowLegendAbove.CheckOnClick = true;
            this.toolStripMenuItemShowLegendAbove.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolStripMenuItemShowLegendAbove.Name = "toolStripMenuItemShowLegendAbove";
            resources.ApplyResources(this.toolStripMenuItemShowLegendAbove, "toolStripMenuItemShowLegendAbove");
            this.toolStripMenuItemShowLegendAbove.Click += new System.EventHandler(this.OnShowLegendClick);
            //
            // toolStripMenuItemScaleProportional
            //
            this.toolStripMenuItemScaleProportional.Checked = true;
            this.toolStripMenuItemScaleProportional.CheckOnClick = true;
            this.toolStripMenuItemScaleProportional.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolStripMenuItemScaleProportional.Name = "toolStripMenuItemScaleProportional";
            resources.ApplyResources(this.toolStripMenuItemScaleProportional, "toolStripMenuItemScaleProportional");
            this.toolStripMenuItemScaleProportional.Click += new System.EventHandler(this.OnScaleProportionalMenuClick);
            //
            // toolStripMenuItemCrossSection
            //
            this.toolStripMenuItemCrossSection.Checked = true;
            this.toolStripMenuItemCrossSection.CheckOnClick = true;
            this.toolStripMenuItemCrossSection.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolStripMenuItemCrossSection.Name = "toolStripMenuItemCrossSection";
            resources.ApplyResources(this.toolStripMenuItemCrossSection, "toolStripMenuItemCrossSection");
            this.toolStripMenuItemCrossSection.Click += new System.EventHandler(this.OnCrossSectionMenuClick);
            //
            // labelX
            //
            resources.ApplyResources(this.labelX, "labelX");
            this.labelX.Name = "labelX";
            //
            // labelY
            //
            resources.ApplyResources(this.labelY, "labelY");
            this.labelY.Name = "labelY";
            //
            // labelShapeInfo
            //
            resources.ApplyResources(this.labelShapeInfo, "labelShapeInfo");
            this.labelShapeInfo.Name = "labelShapeInfo";
            //
            // BViewRoad
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Controls.Add(this.labelShapeInfo);
            this.Controls.Add(this.panelLegendAbove);
            this.Controls.Add(this.labelY);
            this.Controls.Add(this.labelX);
            this.Controls.Add(this.panelLegend);
            this.Controls.Add(this.labelLandMaxX);
            this.Controls.Add(this.labelLandMinX);
            this.Controls.Add(this.panelCanvas);
            this.Controls.Add(this.menuStrip);
            this.Name = "BViewRoad";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxNorth)).EndInit();
            this.panelCanvas.ResumeLayout(false);
            this.contextMenuStrip.ResumeLayout(false);
            this.panelLegendAbove.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxLegendAbove)).EndInit();
            this.panelLegend.ResumeLayout(false);
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>Required designer variable.</summary>
        private System.ComponentModel.IContainer components;

        /// <summary>External point label x land max.</summary>
        private System.Windows.Forms.Label labelLandMaxX;

        /// <summary>External point label x land min.</summary>
        private System.Windows.Forms.Label labelLandMinX;

        /// <summary>Point north.</summary>
        private System.Windows.Forms.PictureBox pictureBoxNorth;

        /// <summary>Representt the content of display.</summary>
        private CanvasControl panelCanvas;

        /// <summary>Represents the legend above content.</summary>
        private CanvasControl panelLegendAbove;

        /// <summary>Represents the legend left content.</summary>
        private System.Windows.Forms.Panel panelLegend;

        /// <summary>Represents the title of the legend.</summary>
        private System.Windows.Forms.GroupBox groupBoxLegend;

        /// <summary>Represents the main manu.</summary>
        private System.Windows.Forms.MenuStrip menuStrip;

        /// <summary>Represents the menu item view.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemView;

        /// <summary>Represents the menu item zoom in.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemZoomIn;

        /// <summary>Represents the menu item zoom out.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemZoomOut;

        /// <summary>Represents the menu item zoom area.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemZoomArea;

        /// <summary>Represents the menu item zoom all.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemZoomAll;

        /// <summary>Represents the menu scale proportional.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemScaleProportional;

        /// <summary>External point label x screen.</summary>
        private System.Windows.Forms.Label labelX;

        /// <summary>External point label y screen.</summary>
        private System.Windows.Forms.Label labelY;

        /// <summary>Represents the menu show legend.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemShowLegendAbove;

        /// <summary>Represents the label of the shape under the mouse.</summary>
        private System.Windows.Forms.Label labelShapeInfo;

        /// <summary>Represents the content of the legend.</summary>
        private System.Windows.Forms.PictureBox pictureBoxLegendAbove;

        /// <summary>Represents the context menu.</summary>
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip;

        /// <summary>Represents the context menu zoom in.</summary>
        private System.Windows.Forms.ToolStripMenuItem zoomInToolStripMenuItem;

        /// <summary>Represents the context menu zoom out.</summary>
        private System.Windows.Forms.ToolStripMenuItem zoomOutToolStripMenuItem;

        /// <summary>Represents the context menu zoom all.</summary>
        private System.Windows.Forms.ToolStripMenuItem zoomAllToolStripMenuItem;

        /// <summary>Represents the context menu zoom area.</summary>
        private System.Windows.Forms.ToolStripMenuItem zoomAreaToolStripMenuItem;

        /// <summary>Represents the context menu show legend.</summary>
        private System.Windows.Forms.ToolStripMenuItem showLegendToolStripMenuItem;

        /// <summary>Represents the context menu scale proportional.</summary>
        private System.Windows.Forms.ToolStripMenuItem scaleProportionalToolStripMenuItem;

        /// <summary>Represents the menu show cross section.</summary>
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemCrossSection;

        /// <summary>Represents the context toggle cross section.</summary>
        private System.Windows.Forms.ToolStripMenuItem crossSectionToolStripMenuItem;
    }
}

/*
 * Draws a two-part road cross-section, with its widths, cross slopes and an optional offset, as a
 * user-painted control. SetDataCrossSection turns lengths and slopes into pixel widths, heights
 * and a crown point, and stores them in fields that OnPaint reads later. It ends by invalidating
 * the control, so a repaint follows. OnPaint draws both slope segments from the crown, passes each
 * to DrawStandSlope for a rotated percent label, and uses DisplayDimenison for the width
 * dimensions. Layout margins come from the constructor and Resize, and Dispose releases the shared
 * pens and font through Cleanup.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace REX.Bridges.Common.Resources.Dialogs.Road
{
    public class BDisplayCrossSection : BExtensionControl
    {
        private IContainer components;
        private double _unit;
        private double W1;
        private double W2;
        private double S1;
        private double S2;
        private double _offSetX;
        private int _W;
        /// <summary>
        /// Pixel width of the first part; _w2 takes the rest of _W, so the two always add up to the
        /// full drawing width.
        /// </summary>
        private int _w1;
        private int _w2;
        /// <summary>
        /// _h1 is the most negative slope drop (or 0) and _h2 the most positive (or 0), both in
        /// pixels; they keep the drawn edges above the baseline.
        /// </summary>
        private int _h1;
        private int _h2;
        private int _ph1;
        private int _ph2;
        private int _offSetPx;
        private int _hmax;
        /// <summary>
        /// _lt holds the margins, _lb is the left end of the baseline, and _lx is the crown point
        /// where the two segments meet.
        /// </summary>
        private Point _lt;
        private Point _lb;
        private Point _lx;
        /// <summary>
        /// X is pixels per length unit, _W divided by the total width; Y is the fixed pixels per
        /// slope unit taken from _d.
        /// </summary>
        private PointF _unitPer;
        private Font _font;
        private Size _clientSize;
        private Pen _penDim;
        private Pen _penDot;
        private Pen _penLine;
        private Pen _penLine1;
        /// <summary>
        /// Gap in pixels kept between the lowest drawn edge and the baseline.
        /// </summary>
        private int Rs = 6;
        private float _d = 4.0F;

        public BDisplayCrossSection()
        {
            InitializeComponent();
            if (!DesignMode)
                DoubleBuffered = true;
            SetStyle(ControlStyles.UserPaint, true);
            Resize += BDisplayCrossSection_Resize;

            // These margins are replaced by different ones on the first Resize.
            _clientSize = ClientRectangle.Size;
            _lt = new Point(20, 20);
            _W = _clientSize.Width - 2 * _lt.X;
            _lb = new Point(_lt.X, _clientSize.Height - 3 * _lt.Y);

            AdjustableArrowCap _arrow = new AdjustableArrowCap(6, 6, false);
            _penDim = new Pen(Color.Black, 1.0F);
            _penDim.CustomStartCap = _arrow;
            _penDim.CustomEndCap = _arrow;

            AdjustableArrowCap _slope = new AdjustableArrowCap(6, 6, false);
            _penDot = new Pen(Color.Black, 1.0F);
            _penDot.CustomStartCap = _slope;

            _penLine1 = new Pen(Color.Black, 1.0F);
            _penLine = new Pen(Color.Blue, 3.0F);
            _font = new System.Drawing.Font("Microsoft Sans Serif", 8.0F);

            // Draws a default flat section with two equal parts until real data is set.
            SetDataCrossSection(10, 10, 0, 0, 0);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);

            // Runs after base disposal so the pens and font it releases stay usable for any last
            // paint.
            Cleanup();
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(BDisplayCrossSection));
            SuspendLayout();
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Window;
            BorderStyle = BorderStyle.FixedSingle;
            Name = "BDisplayCrossSection";
            ResumeLayout(false);
        }

        private string FormatLength(double length)
        {
            string str = Extension.UnitsBridge.FormatLength(length);
            return str;
        }

        private void BDisplayCrossSection_Resize(object sender, EventArgs e)
        {
            _clientSize = ClientRectangle.Size;
            // Only margins, width and baseline are updated here; pixel geometry keeps the values
            // from the last SetDataCrossSection call until that method runs again.
            _lt = new Point(10, 18);
            _W = _clientSize.Width - 2 * _lt.X;
            _lb = new Point(_lt.X, _clientSize.Height - 3 * _lt.Y);
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            base.OnPaint(pe);

            if (!DesignMode)
            {
                Graphics _g = pe.Graphics;
                // Screen Y grows downward, so a positive slope places an edge below the crown.
                Point _p1 = new Point(_lx.X - _w1, _lx.Y + _ph1);
                Point _p2 = new Point(_lx.X + _w2, _lx.Y + _ph2);
                _g.DrawLine(_penLine, _p1, _lx);
                _g.DrawLine(_penLine, _lx, _p2);

                _g.DrawEllipse(_penLine, _lx.X - 2, _lx.Y - 3, 4, 4);
                _g.DrawEllipse(_penLine, _p1.X - 2, _p1.Y - 2, 4, 4);
                _g.DrawEllipse(_penLine, _p2.X - 2, _p2.Y - 2, 4, 4);

                DrawStandSlope(S1, _p1, _lx, pe.Graphics);
                DrawStandSlope(S2, _lx, _p2, pe.Graphics);
                AdjustableArrowCap _arrow = new AdjustableArrowCap(4, 5, true);
                Pen _arrowPen = new Pen(Color.Red, 2);
                // This tick is drawn before the end cap is set, so it has no arrowhead.
                _g.DrawLine(_arrowPen, _lx.X, _lx.Y, _lx.X, _lx.Y + 6);
                _arrowPen.CustomEndCap = _arrow;
                Point _pos0 = new Point(_lx.X, _lx.Y - 4);
                Point _pos1 = new Point(_lx.X + 4, _lx.Y - 13);
                Point _pos2 = new Point(_lx.X + 10, _lx.Y - 21);
                Point _pos3 = new Point(_lx.X + 15, _lx.Y - 25);

                Point[] _points = new Point[]
                {
                    _pos0,
                    _pos1,
                    _pos2,
                    _pos3
                };
                // A tension of 0 joins the points with straight segments.
                _g.DrawCurve(_arrowPen, _points, 0f);

                _arrowPen.Dispose();
                _arrow.Dispose();

                // The two part dimensions share one row and the total width sits one margin lower;
                // the vertical lines below mark the ends and the split.
                DisplayDimenison(W1, _lb.X, _lb.X + _w1, _lb.Y + _lt.Y, _g);
                DisplayDimenison(W2, _lb.X + _w1, _lb.X + _W, _lb.Y + _lt.Y, _g);
                DisplayDimenison(_unit, _lb.X, _lb.X + _W, _lb.Y + 2 * _lt.Y, _g);

                int _hb = (2 * _lt.Y - _hmax);
                if (_hb < 5) _hb = 5;

                _g.DrawLine(_penLine1, _lb.X, _lb.Y, _lb.X, _lb.Y + 2 * _lt.Y + 5);
                _g.DrawLine(_penLine1, _lb.X + _W, _lb.Y, _lb.X + _W, _lb.Y + 2 * _lt.Y + 5);
                _g.DrawLine(_penLine1, _lb.X + _w1, _lb.Y, _lb.X + _w1, _lb.Y + _lt.Y + 5);

                // A positive offset places the offset marker to the left of the crown, at
                // _offSetPx pixels.
                if (_offSetX != 0)
                {
                    _g.DrawEllipse(_penLine, _lx.X - _offSetPx - 2, _lx.Y - 2, 4, 4);
                    // Adding _h1 lifts this row to the height of the highest edge, so the offset
                    // dimension clears the drawn section.
                    int _yTemp = _lb.Y - Rs + _h1 - _h2;
                    _g.DrawLine(_penLine1, _lx.X, _lx.Y, _lx.X, _yTemp - 5);
                    _g.DrawLine(_penLine1, _lx.X - _offSetPx, _lx.Y, _lx.X - _offSetPx, _yTemp - 5);
                    _g.DrawLine(_penDim, _lx.X, _yTemp, _lx.X - _offSetPx, _yTemp);
                    string text = _offSetX.ToString("N0");
                    Size _size = TextRenderer.MeasureText(text, _font);
                    _g.DrawString(text, _font, Brushes.Black, _lx.X - (_offSetPx + _size.Height) / 2, _yTemp - _size.Height - 4);
                }
            }
        }

        private void DisplayDimenison(double text, int p1, int p2, int y, Graphics _g)
        {
            _g.DrawLine(_penDim, p1, y, p2, y);
            string str = FormatLength(text);
            Size _size = TextRenderer.MeasureText(str, _font);
            // The label is centred over the line, with its bottom resting on the line.
            _g.DrawString(str, _font, Brushes.Black, (p1 + p2 - _size.Width)/2, y - _size.Height);
        }

        /// <summary>
        /// Draws on a 50 by 50 bitmap rotated about its centre by the segment angle, then centres
        /// that bitmap on the segment midpoint, so the label follows the slope.
        /// </summary>
        private void DrawStandSlope(double text, Point p1, Point p2, Graphics _g)
        {
            int _w = 50;
            int _h = 18;
            int _clr = 10;
            Bitmap _bmp = new Bitmap(_w, _w);
            Graphics _gp = Graphics.FromImage(_bmp);
            Matrix _m = new Matrix();
            PointF _origin = new PointF(_w / 2f, _w / 2f);
            _gp.SmoothingMode = SmoothingMode.AntiAlias;
            _gp.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            AdjustableArrowCap _arrow = new AdjustableArrowCap(6, 6, false);
            _penDot = new Pen(Color.Black, 1.0F);
            _penDot.CustomStartCap = _arrow;

            // The slope angle in degrees, with 180/3.14 as the radian factor; a segment that falls
            // to the right gives a positive angle.
            double _degrees = 180 / 3.14 * Math.Atan((double)(p2.Y - p1.Y) / (p2.X - p1.X));

            // Sets which end of the line gets the start-cap arrow; for a positive angle the arrow
            // lands on the right end, pointing down the slope.
            int _k = _degrees >= 0 ? -1 : 1;

            _m.RotateAt((float)_degrees, _origin);
            _gp.Transform = _m;

            _gp.DrawLine(_penDot, _origin.X - _k * _h, _origin.Y - _clr, _origin.X + _k * _h, _origin.Y - _clr);
            // The sign is flipped for display: S = 2 is shown as "-2%", and S = 1.5 as "-1.50%".
            string str = !(Math.Abs(text % 1) > 0) ? (-text).ToString("N0") : (-text).ToString("N2");
            str = str + "%";
            Size _size = TextRenderer.MeasureText(str, _font);
            _gp.DrawString(str, _font, Brushes.Black, _origin.X - _size.Width / 2, _origin.Y - _size.Height - _clr - 2);

            Point _position = new Point((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2);
            _g.DrawImage(_bmp, _position.X - 25, _position.Y - 25);

            _gp.Dispose();
            _bmp.Dispose();
            _m.Dispose();
        }

        /// <summary>
        /// Example: a 280 px width, _lb = (10,146) and data (7, 3, 2, -1, 0) give 28 px per unit,
        /// _w1 = 196, _w2 = 84, _ph1 = 8, _ph2 = -4, _h1 = -4 and _h2 = 8. The crown lands at
        /// (206,132), with edges at (10,140) and (290,128).
        /// </summary>
        public void SetDataCrossSection(double W1, double W2, double S1, double S2, double offSet)
        {
            this.W1 = W1;
            this.W2 = W2;
            this.S1 = S1;
            this.S2 = S2;
            _unit = W1 + W2;
            _offSetX = offSet;
            _unitPer = new PointF((float)((_W / _unit)), _d);
            _w1 = (int)(_unitPer.X * W1);
            _w2 = _W - _w1;

            _ph1 = (int)(_unitPer.Y * S1);
            _ph2 = (int)(_unitPer.Y * S2);

            double _h0 = Math.Min(_ph1, _ph2);

            _h1 = _h0 < 0 ? (int)Math.Round(_h0) : 0;

            _h0 = Math.Max(_ph1, _ph2);

            _h2 = _h0 > 0 ? (int)Math.Round(_h0) : 0;

            // Raising the crown by _h2 puts the lower edge exactly Rs pixels above the baseline.
            _lx = new Point(_lb.X + _w1, _lb.Y - Rs - _h2);

            _offSetPx = (int)(_offSetX * _unitPer.X);
            Invalidate();
        }

        private void Cleanup()
        {
            // Each resource is nulled after disposal, so a second call does nothing.
            if (_penDim != null)
            {
                _penDim.Dispose();
                _penDim = null;
            }

            if (_penDot != null)
            {
                _penDot.Dispose();
                _penDot = null;
            }

            if (_penLine1 != null)
            {
                _penLine1.Dispose();
                _penLine1 = null;
            }

            if (_penLine != null)
            {
                _penLine.Dispose();
                _penLine = null;
            }

            if (_font != null)
            {
                _font.Dispose();
                _font = null;
            }
        }
    }
}

/*
 * Shows a bridge cross-section's analytical model as a 2D YZ drawing over a measured grid. Each
 * time the inner panel paints, the length and angle typed in the two edit boxes select a
 * cross-section, and the straight lines and points of every element's analytical model are
 * gathered. FindPoints turns the lines into padded corner points, DrawMesh draws labelled ticks
 * and a dot grid between those corners, and the model is drawn on top in green. The corners are
 * kept so the mouse tooltip can map the pointer back to model coordinates. Repaints come from the
 * update button, from resizing or from any other invalidation.
 */
using System;
using System.Collections.Generic;

using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Utilities;

using REX.Bridges.Common.Resources.Strings;

using System.ComponentModel;
using System.Globalization;

using System.Drawing;
using System.Drawing.Drawing2D;



using System.Windows.Forms;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	public class BAnalyticalModelControl : BUserControl
	{
		public BAnalyticalModelControl()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Runtime constructor; the parameterless one only builds the layout. Both boxes start at
		/// zero, so the first paint asks for the cross-section at length 0 and angle 0.
		/// </summary>
		public BAnalyticalModelControl(BExtension extension)
			: base(extension)
		{
			InitializeComponent();
			ResizeRedraw = true;
			txtValue1.Text = "0";
			txtValue2.Text = "0";
			// The one-pixel bitmap is the stamp DrawMesh draws at every grid intersection.
			mImage = new Bitmap(1, 1);
			mImage.SetPixel(0, 0, Color.Black);
		}

		/// <summary>
		/// Color of the grid dots.
		/// </summary>
		[DefaultValue(typeof(Color), "Black")]
		public virtual Color DotColor
		{
			// The colour lives in the bitmap's only pixel, so setting it recolours every dot on
			// the next paint. Without the bitmap, it reads as black and writes are ignored.
			get { return mImage != null ? mImage.GetPixel(0, 0) : Color.Black; }
			set { if (mImage != null) { mImage.SetPixel(0, 0, value); } }
		}

		/// <summary>
		/// Wired to the update button. Invalidating children makes the panel repaint and re-read
		/// the length and angle boxes.
		/// </summary>
		private void Refresh(Object sender, EventArgs e)
		{
			Invalidate(true);
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			// The panel's size is the drawing board, so a resize changes the scale and the panel
			// must be redrawn.
			panel1.Invalidate();
		}

		/// <summary>
		/// Minor tick on the maximum-Z edge: Y is shifted by floorThickness, and the tick runs from
		/// start.Z down to start.Z - offsetWidth.
		/// </summary>
		private BLine _CreateLineSide(BXyz start, double floorThickness, double offsetWidth)
		{
			BXyz start1 = new BXyz(start.X, start.Y + floorThickness, start.Z);
			BXyz end1 = new BXyz(start.X, start.Y + floorThickness, start.Z - offsetWidth);
			return new BLine(start1, end1);
		}

		/// <summary>
		/// Mirror of _CreateLineSide for the minimum-Z edge: the same Y shift, with the tick rising
		/// from start.Z to start.Z + offsetWidth.
		/// </summary>
		private BLine _CreateRoundSide(BXyz start, double floorThickness, double offsetWidth)
		{
			BXyz start1 = new BXyz(start.X, start.Y + floorThickness, start.Z + offsetWidth);
			BXyz end1 = new BXyz(start.X, start.Y + floorThickness, start.Z);
			return new BLine(start1, end1);
		}

		/// <summary>
		/// Minor tick on the minimum-Y edge: Z is lowered by offsetHeight, and the tick runs from
		/// start.Y to start.Y + offsetWidth.
		/// </summary>
		private BLine _CreateUpperSide(BXyz start, double offsetHeight, double offsetWidth)
		{
			BXyz start1 = new BXyz(start.X, start.Y, start.Z - offsetHeight);
			BXyz end1 = new BXyz(start.X, start.Y + offsetWidth, start.Z - offsetHeight);
			return new BLine(start1, end1);
		}

		/// <summary>
		/// Same as _CreateUpperSide, but the tick runs toward smaller Y, for the maximum-Y edge.
		/// </summary>
		private BLine _CreateDownSide(BXyz start, double offsetHeight, double offsetWidth)
		{
			BXyz start1 = new BXyz(start.X, start.Y, start.Z - offsetHeight);
			BXyz end1 = new BXyz(start.X, start.Y - offsetWidth, start.Z - offsetHeight);
			return new BLine(start1, end1);
		}

		/// <summary>
		/// Draws the scale between startPoint (maximum Y and Z) and endPoint (minimum). Spacing is
		/// fixed in pixels and converted to model units per axis, so the labels show model lengths
		/// at round pixel steps.
		/// </summary>
		private void DrawMesh(BXyz startPoint, BXyz endPoint, Size boardSize, Graphics graphics)
		{
			Image image = mImage;
			Brush textBrush = new SolidBrush(ForeColor);
			FontFamily fontFamily = new FontFamily("Verdana");

			List<String> values = new List<String>(); //значения разметки
			List<BXyz> lines = new List<BXyz>(); //координатные точки разметки

			List<BLine> tracks = new List<BLine>();
			List<BLine> lines1 = new List<BLine>();
			List<List<Point>> numbers = new List<List<Point>>();

			List<BXyz> dotUplines = new List<BXyz>();
			List<BXyz> dotDownlines = new List<BXyz>();
			SizeF valueSize;
			RectangleF textArea;
			GraphicsPath path = new GraphicsPath();

			// Model units per pixel. Example: Y running from 11 down to -9 on a 400-pixel board
			// gives 20 / 400 = 0.05, so a 100-pixel major step is 5 units and a 15-pixel tick is
			// 0.75 units.
			var lXEntity = (startPoint.Y - endPoint.Y) / boardSize.Width;
			var lYEntity = (startPoint.Z - endPoint.Z) / boardSize.Height;
			// Pixel constants: a major tick every 100 pixels, major ticks 15 long, no major tick
			// within 30 of the board edge, minor ticks 10 long, and 5 subdivisions, which puts a
			// minor tick every 20 pixels (lX1).
			var meterOnSting = 100;
			var unitOfLength = 15;
			var lY1 = 30;
			var lX3 = 10;
			var udarenie = 5;
			double lX2;
			var lX1 = meterOnSting / udarenie;
			var lY2 = unitOfLength * lXEntity;
			var y3 = unitOfLength * lYEntity;
			var distanceXOfRoute = lX3 * lXEntity;
			var distanceYOfRoute = lX3 * lYEntity;
			double iValue = 0;
			int x11 = 0;
			int y11 = 0;
			int k = 0;
			bool key = true;
			lX2 = startPoint.Y - lXEntity * lY1;
			double c = 0;
			// Major Y ticks from 0 toward the maximum-Y edge. Each one adds a point pair on the
			// maximum-Z edge and another on the minimum-Z edge, with one label per pair, so lines
			// and values stay in step.
			for (double i = 0; i < lX2; i = i + lXEntity * meterOnSting)
			{
				lines.Add(new BXyz(startPoint.X, i, startPoint.Z));
				lines.Add(new BXyz(startPoint.X, i, startPoint.Z - y3));
				values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
				dotUplines.Add(new BXyz(startPoint.X, i, startPoint.Z - y3));
				lines.Add(new BXyz(endPoint.X, i, endPoint.Z));
				lines.Add(new BXyz(endPoint.X, i, endPoint.Z + y3));
				values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
				for (int l = 1; l < udarenie; l++)
				{
					var points = _CreateLineSide(
						new BXyz(startPoint.X, i, startPoint.Z), lX1 * lXEntity * l, distanceYOfRoute);
					// A minor tick is kept only while it stays at least one minor step clear of
					// the edge.
					if (Math.Abs(points.Start.Y) < Math.Abs(startPoint.Y) - lX1 * lXEntity)
					{
						tracks.Add(points);
						dotUplines.Add(points.End);
						tracks.Add(_CreateRoundSide(
							new BXyz(endPoint.X, i, endPoint.Z), lX1 * lXEntity * l, distanceYOfRoute));
					}
				}
				// k counts the Y-axis labels; the label pass uses it to tell them from the Z-axis
				// labels that follow.
				k = k + 2;
				iValue += lXEntity * meterOnSting;
				c += 1;
			}

			iValue = -(lXEntity * meterOnSting);
			lX2 = endPoint.Y - lXEntity * meterOnSting + lXEntity * lY1;
			// Negative Y side, starting one step below 0 so that 0 is not repeated. The loop runs
			// one step past the margin so minor ticks still fill the last gap, while the inner
			// test keeps major ticks and labels inside it.
			for (double i = -(lXEntity * meterOnSting); i > lX2; i = i - lXEntity * meterOnSting)
			{
				if (i > endPoint.Y + lXEntity * lY1)
				{
					lines.Add(new BXyz(startPoint.X, i, startPoint.Z));
					lines.Add(new BXyz(startPoint.X, i, startPoint.Z - y3));
					values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
					dotUplines.Add(new BXyz(startPoint.X, i, startPoint.Z - y3));
					lines.Add(new BXyz(endPoint.X, i, endPoint.Z));
					lines.Add(new BXyz(endPoint.X, i, endPoint.Z + y3));
					values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
					k = k + 2;
					iValue -= lXEntity * meterOnSting;
				}

				for (int l = 1; l < udarenie; l++)
				{
					var points = _CreateLineSide(
						new BXyz(startPoint.X, i, startPoint.Z), lX1 * lXEntity * l, distanceYOfRoute);
					if (Math.Abs(points.Start.Y) < Math.Abs(endPoint.Y) - lX1 * lXEntity)
					{
						tracks.Add(points);
						dotUplines.Add(points.End);
						tracks.Add(_CreateRoundSide(
							new BXyz(endPoint.X, i, endPoint.Z), lX1 * lXEntity * l, distanceYOfRoute));
					}
				}

				c += 1;
			}

			iValue = 0;
			lX2 = endPoint.Z + lYEntity * lY1;
			double iY = 0;
			// Same scheme down the Z axis: major ticks on the maximum-Y and minimum-Y edges, with
			// their Z values collected in dotDownlines.
			for (double i = 0; i > lX2; i = i - lYEntity * meterOnSting)
			{
				lines.Add(new BXyz(startPoint.X, startPoint.Y, i));
				lines.Add(new BXyz(startPoint.X, startPoint.Y - lY2, i));
				values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
				dotDownlines.Add(new BXyz(startPoint.X, startPoint.Y - lY2, i));
				lines.Add(new BXyz(endPoint.X, endPoint.Y, i));
				lines.Add(new BXyz(endPoint.X, endPoint.Y + lY2, i));
				values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
				for (int l = 1; l < udarenie; l++)
				{
					var points = _CreateDownSide(
						new BXyz(startPoint.X, startPoint.Y, i), lX1 * lYEntity * l, distanceXOfRoute);
					if (Math.Abs(points.Start.Z) < Math.Abs(endPoint.Z) - lX1 * lYEntity)
					{
						tracks.Add(points);
						dotDownlines.Add(points.End);
						tracks.Add(_CreateUpperSide(
							new BXyz(endPoint.X, endPoint.Y, i), lX1 * lYEntity * l, distanceXOfRoute));
					}
				}

				x11 += 2;
				iValue -= lYEntity * meterOnSting;
				iY += 1;
			}

			iValue = lYEntity * meterOnSting;
			lX2 = startPoint.Z + lYEntity * meterOnSting - lYEntity * lY1;
			// Positive Z side, built the same way as the negative Y loop.
			for (double i = lYEntity * meterOnSting; i < lX2; i = i + lYEntity * meterOnSting)
			{
				if (i < startPoint.Z - lYEntity * lY1)
				{
					lines.Add(new BXyz(startPoint.X, startPoint.Y, i));
					lines.Add(new BXyz(startPoint.X, startPoint.Y - lY2, i));
					values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
					dotDownlines.Add(new BXyz(startPoint.X, startPoint.Y - lY2, i));
					lines.Add(new BXyz(endPoint.X, endPoint.Y, i));
					lines.Add(new BXyz(endPoint.X, endPoint.Y + lY2, i));
					values.Add(this.Extension.UnitsBridge.FormatLength(iValue));
					y11 += 2;
					iValue += lYEntity * meterOnSting;
				}

				for (int l = 1; l < udarenie; l++)
				{
					var points = _CreateDownSide(
						new BXyz(startPoint.X, startPoint.Y, i), lX1 * lYEntity * l, distanceXOfRoute);
					if (Math.Abs(points.Start.Z) < Math.Abs(startPoint.Z) - lX1 * lYEntity)
					{
						tracks.Add(points);
						dotDownlines.Add(points.End);
						tracks.Add(_CreateUpperSide(
							new BXyz(endPoint.X, endPoint.Y, i), lX1 * lYEntity * l, distanceXOfRoute));
					}
				}

				iY += 1;
			}

			int j = 0;
			int wValue = 0;

			// Odd indices are the outer tick ends. Each one gets label values[wValue], and the
			// pair becomes a tick line.
			for (int i = 1; i < lines.Count; i += 2)
			{
				var line = lines[i];
				Point point = line.AsDrawableYZ(boardSize, startPoint, endPoint);
				valueSize = (graphics.MeasureString(values[wValue], this.Font));
				// The first k labels are Y labels, centred horizontally; the rest are Z labels,
				// centred vertically. Pairs alternate between the maximum and minimum edges, so
				// key alternates placement. Labels on the maximum edge sit at the tick end, while
				// those on the minimum edge move back by the text height or width. Since k is
				// even, key is true again when the Z labels start.
				if (j < k)
				{
					point.X = point.X - ((int)valueSize.Width / 2);
					if (key == true)
					{
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						textArea = new RectangleF(point.X, point.Y, valueSize.Width, valueSize.Height);
						// The path keeps growing, and all of it is cut from the clip, so later
						// dots and lines, including the model drawn after DrawMesh returns, never
						// cover a label.
						path.AddRectangle(textArea);
						graphics.ExcludeClip(new Region(path));
						key = false;
					}
					else if (key == false)
					{
						point.Y = point.Y - (int)valueSize.Height;
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						textArea = new RectangleF(point.X, point.Y, valueSize.Width, valueSize.Height);
						path.AddRectangle(textArea);
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						graphics.ExcludeClip(new Region(path));
						key = true;
					}
				}
				else
				{
					point.Y = point.Y - (int)valueSize.Height / 2;
					if (key == true)
					{
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						textArea = new RectangleF(point.X, point.Y, valueSize.Width, valueSize.Height);
						path.AddRectangle(textArea);
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						graphics.ExcludeClip(new Region(path));
						key = false;
					}
					else if (key == false)
					{
						point.X = point.X - (int)valueSize.Width;
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						textArea = new RectangleF(point.X, point.Y, valueSize.Width, valueSize.Height);
						path.AddRectangle(textArea);
						graphics.DrawString(values[wValue], this.Font, textBrush, point);
						graphics.ExcludeClip(new Region(path));
						key = true;
					}
				}

				j++;

				lines1.Add(new BLine(lines[i - 1], lines[i]));
				wValue++;
			}

			key = true;
			foreach (BLine line in tracks)
			{
				lines1.Add(line);
			}

			// Pairs every Y position from the horizontal ticks, minor ones included, with every Z
			// position from the vertical ticks, which forms the dot grid.
			foreach (BXyz dot in dotUplines)
			{
				foreach (BXyz point in dotDownlines)
				{
					var newPoint = new BXyz(dot.X, dot.Y, point.Z);
					PointF finalPoint = (PointF)newPoint.AsDrawableYZ(boardSize, startPoint, endPoint);
					graphics.DrawImage(image, finalPoint);
				}
			}

			// Tick lines and minor tracks are drawn last, in violet, still clipped around the
			// labels.
			foreach (BLine line in lines1)
			{
				GraphicsPath line1 = line.AsDrawableYZ(boardSize, startPoint, endPoint);
				graphics.DrawPath(Pens.Violet, line1);
			}

			textBrush.Dispose();
		}

		private void panel1_Paint(object sender, PaintEventArgs e)
		{
			// mPainting stops a nested paint while one is running. In the designer, the panel
			// stays blank.
			if (!DesignMode && !mPainting)
			{
				mPainting = true;
				List<BLine> lines = new List<BLine>();
				List<BXyz> points = new List<BXyz>();
				var topLeftPoint = new BXyz(0, 0, 0);
				var bottomRightPoint = new BXyz(0, 0, 0);
				double angle = 0;
				// An empty box counts as zero. Text is parsed with the invariant culture, matching
				// the boxes' "." separator, and the angle is converted from degrees to radians for
				// GetCrossSection.
				if (!String.IsNullOrEmpty(txtValue2.Text))
				{
					angle = Convert.ToDouble(txtValue2.Text, CultureInfo.InvariantCulture);
				}
				angle = angle * Math.PI / 180;
				double length = 0;
				if (!String.IsNullOrEmpty(txtValue1.Text))
				{
					length = Convert.ToDouble(txtValue1.Text, CultureInfo.InvariantCulture);
				}
				BCrossSection pln = this.Extension.Bridge.RoadWrapper.GetCrossSection(length, angle);
				foreach (var element in this.Extension.Bridge.GetElements(pln))
				{
					BAnalyticalModel m = element.GetAnalyticalModel(pln);
					if (m != null)
					{
						foreach (var tmp in m.Curves)
						{
							BLine line = tmp.Curve as BLine;
							if (line != null)
							{
								lines.Add(line);
							}
						}
						if (m.Outline != null)
						{
							foreach (var tmp in m.Outline)
							{
								BLine line = tmp.Curve as BLine;
								if (line != null)
								{
									lines.Add(line);
								}
							}
						}
						foreach (BAnalyticalPoint t in m.Points)
						{
							BXyz Point = t.Point;
							points.Add(Point);
						}
					}
				}
				// The corners come from lines only, so points outside the lines' extent fall off
				// the board.
				FindPoints(lines, out topLeftPoint, out bottomRightPoint);
				DrawMesh(topLeftPoint, bottomRightPoint, panel1.Size, e.Graphics);
				// With two or fewer lines, only the mesh appears.
				if (lines != null && lines.Count > 2)
				{
					foreach (BLine line in lines)
					{
						GraphicsPath curve = line.AsDrawableYZ(panel1.Size, topLeftPoint, bottomRightPoint);
						BXyz start = line.Start;
						var startPoint = start.AsDrawableYZ(panel1.Size, topLeftPoint, bottomRightPoint);
						BXyz end = line.End;
						var endPoint = end.AsDrawableYZ(panel1.Size, topLeftPoint, bottomRightPoint);
						e.Graphics.DrawPath(Pens.Green, curve);
					}
					foreach (BXyz point in points)
					{
						Point loc = point.AsDrawableYZ(panel1.Size, topLeftPoint, bottomRightPoint);
						// A 2 by 2 circle stroked with the 5-pixel mPen gives a round marker.
						e.Graphics.DrawArc(mPen, loc.X - 1, loc.Y - 1, 2, 2, 0, 360);
					}
					lines.Clear();
				}
				// Stored for the tooltip even when the model was not drawn.
				TopLeftPointCore = topLeftPoint;
				BottomRightPointCore = bottomRightPoint;
				mPainting = false;
			}
		}

		/// <summary>
		/// Bounding box of all line ends, with every bound starting at zero so the box always holds
		/// the origin, then padded by one unit. Example: X at 0, Y from 2 to 8 and Z from -3 to -1
		/// give (1, 9, 1) and (-1, -1, -4). An empty list gives (1, 1, 1) and (-1, -1, -1).
		/// </summary>
		private void FindPoints(List<BLine> lines, out BXyz topLeftPoint, out BXyz bottomRightPoint)
		{
			double maxX = 0;
			double maxY = 0;
			double maxZ = 0;
			double minX = 0;
			double minY = 0;
			double minZ = 0;
			foreach (BLine line in lines)
			{
				if (line.Start.X < minX) { minX = line.Start.X; }
				if (line.Start.X > maxX) { maxX = line.Start.X; }
				if (line.Start.Y < minY) { minY = line.Start.Y; }
				if (line.Start.Y > maxY) { maxY = line.Start.Y; }
				if (line.Start.Z < minZ) { minZ = line.Start.Z; }
				if (line.Start.Z > maxZ) { maxZ = line.Start.Z; }
				if (line.End.X < minX) { minX = line.End.X; }
				if (line.End.X > maxX) { maxX = line.End.X; }
				if (line.End.Y < minY) { minY = line.End.Y; }
				if (line.End.Y > maxY) { maxY = line.End.Y; }
				if (line.End.Z < minZ) { minZ = line.End.Z; }
				if (line.End.Z > maxZ) { maxZ = line.End.Z; }
			}
			topLeftPoint = new BXyz(maxX + 1, maxY + 1, maxZ + 1);
			bottomRightPoint = new BXyz(minX - 1, minY - 1, minZ - 1);
		}

		/// <summary>
		/// Maps the pointer to model coordinates using the corners from the last paint, and shows
		/// them 24 pixels right of the cursor.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (ToolTipCore != null)
			{
				BXyz clickPoint = BEx.FromDrawableYZ(e.Location, panel1.Size, TopLeftPoint, BottomRightPoint);
				String text = "x: " + clickPoint.X + "   y: " + clickPoint.Y + "   z: " + clickPoint.Z;
				ToolTipCore.Show(text, this, e.Location.X + 24, e.Location.Y);
			}
		}

		/// <summary>
		/// The paint handler writes the corners through these Core setters; TopLeftPoint and
		/// BottomRightPoint expose them read-only.
		/// </summary>
		protected virtual BXyz TopLeftPointCore
		{
			get { return mTopLeftPoint; }
			set { mTopLeftPoint = value; }
		}

		public virtual BXyz TopLeftPoint
		{
			get { return TopLeftPointCore; }
		}

		protected virtual BXyz BottomRightPointCore
		{
			get { return mBottomRightPoint; }
			set { mBottomRightPoint = value; }
		}

		public virtual BXyz BottomRightPoint
		{
			get { return BottomRightPointCore; }
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			if (ToolTipCore != null)
			{
				ToolTipCore.Hide(this);
			}
		}

		/// <summary>
		/// Borrows the hosting BExtensionForm's ToolTip on first use and caches it. Outside such a
		/// form it returns null, so the mouse handlers do nothing, and the lookup is repeated on
		/// the next call.
		/// </summary>
		protected virtual ToolTip ToolTipCore
		{
			get
			{
				if (toolTip == null)
				{
					var parent = FindForm() as BExtensionForm;
					if (parent != null)
					{
						toolTip = parent.ToolTip;
					}
				}
				return toolTip;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(BAnalyticalModelControl));
			this.panel1 = new BPanel();
			this.userControl11 = new BFlowLayoutPanel();
			this.btnUpDate = new System.Windows.Forms.Button();
			this.txtValue2 = new BEditBox();
			this.label2 = new System.Windows.Forms.Label();
			this.txtValue1 = new BEditBox();
			this.label1 = new System.Windows.Forms.Label();
			this.userControl11.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			resources.ApplyResources(this.panel1, "bPanel1");
			this.panel1.BackColor = System.Drawing.SystemColors.Window;
			this.panel1.Name = "bPanel1";
			this.panel1.Paint += new System.Windows.Forms.PaintEventHandler(this.panel1_Paint);
			// 
			// userControl11
			// 
			this.userControl11.Controls.Add(this.btnUpDate);
			this.userControl11.Controls.Add(this.txtValue2);
			this.userControl11.Controls.Add(this.label2);
			this.userControl11.Controls.Add(this.txtValue1);
			this.userControl11.Controls.Add(this.label1);
			resources.ApplyResources(this.userControl11, "bFlowLayoutPanel1");
			this.userControl11.Name = "bFlowLayoutPanel1";
			// 
			// btnUpDate
			// 
			resources.ApplyResources(this.btnUpDate, "btnUpDate");
			this.btnUpDate.Name = "btnUpDate";
			this.btnUpDate.UseVisualStyleBackColor = true;
			this.btnUpDate.Click += new System.EventHandler(this.Refresh);
			// 
			// txtValue2
			// 
			this.txtValue2.BackColor = System.Drawing.SystemColors.Window;
			this.txtValue2.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.txtValue2.Complex = false;
			this.txtValue2.ComplexSpaceSeparator = false;
			this.txtValue2.ComplexUnitOnEnd = false;
			this.txtValue2.CorrectValue = BParameterSymbol.FrontOffset;
			this.txtValue2.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
			this.txtValue2.Epsilon = 0;
			this.txtValue2.InvalidCharacters = BParameterSymbol.FrontOffset;
			resources.ApplyResources(this.txtValue2, "bEditBox2");
			this.txtValue2.MaxTokens = 0;
			this.txtValue2.MinTokens = 0;
			this.txtValue2.Name = "bEditBox2";
			this.txtValue2.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Blank;
			this.txtValue2.OriginalTextOnEnter = false;
			this.txtValue2.RangeMax = 0;
			this.txtValue2.RangeMin = 0;
			this.txtValue2.RememberCorrect = false;
			this.txtValue2.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Round;
			this.txtValue2.RoundingIncrement = 1E-08;
			this.txtValue2.Separator = ".";
			this.txtValue2.ValidateOnLostFocus = true;
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// txtValue1
			// 
			this.txtValue1.BackColor = System.Drawing.SystemColors.Window;
			this.txtValue1.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.txtValue1.Complex = false;
			this.txtValue1.ComplexSpaceSeparator = false;
			this.txtValue1.ComplexUnitOnEnd = false;
			this.txtValue1.CorrectValue = BParameterSymbol.FrontOffset;
			this.txtValue1.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
			this.txtValue1.Epsilon = 0;
			this.txtValue1.InvalidCharacters = BParameterSymbol.FrontOffset;
			resources.ApplyResources(this.txtValue1, "bEditBox1");
			this.txtValue1.MaxTokens = 0;
			this.txtValue1.MinTokens = 0;
			this.txtValue1.Name = "bEditBox1";
			this.txtValue1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Blank;
			this.txtValue1.OriginalTextOnEnter = false;
			this.txtValue1.RangeMax = 0;
			this.txtValue1.RangeMin = 0;
			this.txtValue1.RememberCorrect = false;
			this.txtValue1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Round;
			this.txtValue1.RoundingIncrement = 1E-08;
			this.txtValue1.Separator = ".";
			this.txtValue1.ValidateOnLostFocus = true;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// BAnalyticalModelControl
			// 
			this.Controls.Add(this.userControl11);
			this.Controls.Add(this.panel1);
			this.Name = "BAnalyticalModelControl";
			resources.ApplyResources(this, "$this");
			this.userControl11.ResumeLayout(false);
			this.userControl11.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion

		/// <summary>
		/// The grid dot stamp whose pixel holds DotColor.
		/// </summary>
		private Bitmap mImage;
		/// <summary>
		/// True only while panel1_Paint is drawing.
		/// </summary>
		private Boolean mPainting = false;
		private System.Windows.Forms.ToolTip toolTip;
		private System.ComponentModel.IContainer components;
		private BPanel panel1;
		private BFlowLayoutPanel userControl11;
		private System.Windows.Forms.Button btnUpDate;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private BEditBox txtValue2;
		private BEditBox txtValue1;
		/// <summary>
		/// Wide pen for the model's point markers.
		/// </summary>
		private Pen mPen = new System.Drawing.Pen(System.Drawing.Brushes.MediumPurple, 5f);
		private BXyz mTopLeftPoint = default(BXyz);
		private BXyz mBottomRightPoint = default(BXyz);
	}
}

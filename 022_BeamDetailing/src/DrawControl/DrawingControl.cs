/*
 * A user control that wraps a MultiPictureBox and a horizontal scrollbar, and draws lines,
 * rectangles, ellipses, text, polygons and dimension annotations given in drawing units. Each
 * drawing method multiplies its coordinates by coeff and paints into the picture box's base bitmap
 * (Back variants), overlay bitmap (Act variants), mask bitmap (Sel variants), or all three when
 * the name has no suffix. The Initialize overloads size the surface, set coeff, place the
 * scrollbar and derive the dimension style from the surface height, and every resize reruns the
 * parameterless overload. The dimension methods need one of these to have run, because until then
 * the style's font is null. Drawing changes only the bitmaps, and the screen updates when Confirm
 * or ClearBmp invalidates the picture box. Rectangles can be registered with the picture box as
 * regions, and its selection events are re-raised as EventSelectionChanged.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.ComponentModel;
using PictureGrid;

namespace DrawControl
{
	public class DrawingControl:UserControl
	{
		/// <summary>
		/// Signature of EventSelectionChanged: it receives the index that the picture box reports
		/// for the newly selected region.
		/// </summary>
		public delegate void SelectionChanged(int RegionIndex);

		private System.ComponentModel.IContainer components;
		private HScrollBar hScroll;
		/// <summary>
		/// Surface that owns the base, overlay and mask bitmaps every drawing method paints into,
		/// and the cells registered through the addRegion family.
		/// </summary>
		private MultiPictureBox pictDraw;

		/// <summary>
		/// dimeStyle is created before InitializeComponent so that DefineDimeStyle, which skips a
		/// null style, has an object to fill whenever an Initialize call runs. All three
		/// picture-box colours start as the given colour and coeff starts at 1. The picture box's
		/// SelectionChanged is routed through ChangeSelReg, so subscribers to EventSelectionChanged
		/// hear about clicks on regions.
		/// </summary>
		public DrawingControl(Color BackGroundColor)
		{
			dimeStyle=new DimensionStyle();
			InitializeComponent();
			pictDraw.SetColors(BackGroundColor,BackGroundColor,BackGroundColor);
			coeff=1.0;
			pictDraw.SelectionChanged+=new MultiPictureBox.SelectionHandler(ChangeSelReg);
		}
		/// <summary>
		/// Default constructor: white is used for the background, active and selection colours
		/// alike.
		/// </summary>
		public DrawingControl():this(Color.White)
		{
		}

		public event SelectionChanged EventSelectionChanged;
		/// <summary>
		/// This is the picture box's own BackColor property, which is separate from the three
		/// bitmap colours that SetColors and the BColor, SColor and AColor properties manage.
		/// </summary>
		public Color BackGroundColor
		{
			get
			{
				return pictDraw.BackColor;
			}
			set
			{
				pictDraw.BackColor=value;
			}
		}
		/// <summary>
		/// BColor, SColor and AColor read and write the picture box's base, mask and overlay
		/// colours. The pairing of S with mask and A with overlay matches the Sel methods, which
		/// draw on the mask bitmap, and the Act methods, which draw on the overlay bitmap.
		/// </summary>
		public Color BColor
		{
			get
			{
				return pictDraw.GetBaseColor();
			}
			set
			{
				pictDraw.SetBaseColor (value);
			}
		}
		public Color SColor
		{
			get
			{
				return pictDraw.GetMaskColor();
			}
			set
			{
				pictDraw.SetMaskColor (value);
			}
		}
		public Color AColor
		{
			get
			{
				return pictDraw.GetOverlayColor();
			}
			set
			{
				pictDraw.SetOverlayColor (value);
			}
		}
		/// <summary>
		/// Exposed so callers can read or move the scroll position; hScroll_ValueChanged shifts the
		/// surface whenever the value changes.
		/// </summary>
		public HScrollBar HScroll
		{
			get
			{
				return hScroll;
			}
		}
		// Coefficient by which geometrical dimentions in structure must be multiplied to 
		// display image on the screen. Constructor assigns 1 to coeff.
		private double coeff;
		/// <summary>
		/// A new Coeff affects only later draw and addRegion calls; nothing already in the bitmaps
		/// is rescaled. Every Initialize overload except the one taking only three colours and
		/// scroll overwrites it, and so does each resize.
		/// </summary>
		public double Coeff
		{
			get
			{
				return coeff;
			}
			set
			{
				coeff=value;
			}
		}
		private DimensionStyle dimeStyle;
		/// <summary>
		/// The style object may be replaced, but the next Initialize call, including the one each
		/// resize triggers, overwrites its fields with values derived from the surface height. The
		/// dimension methods read it without a null check.
		/// </summary>
		public DimensionStyle DimLineStyle
		{
			get
			{
				return dimeStyle;
			}
			set
			{
				dimeStyle=value;
			}
		}
		/// <summary>
		/// Size of the drawing surface, which can be wider than the control when the scrollbar is
		/// in use. ControlHeight excludes the scrollbar's height.
		/// </summary>
		public int ControlWidth
		{
			get
			{
				return pictDraw.Width;
			}
		}
		public int ControlHeight
		{
			get
			{
				return pictDraw.Height;
			}
		}
		/// <summary>
		/// Default layout, also run on every resize. The surface is as wide as the control and as
		/// tall as the control minus the scrollbar, the bitmaps are rebuilt, the scrollbar is
		/// placed under the surface, the dimension style is recomputed and coeff goes back to 1.
		/// Any scale or wider surface set by another overload is lost.
		/// </summary>
		public void Initialize()
		{
			pictDraw.BackgroundImage=null;
			pictDraw.Location=new Point(0,0);
			pictDraw.Width=this.Width;
			pictDraw.Height=this.Height-hScroll.Height;
			pictDraw.Parent=this;
			pictDraw.RebuildBitmaps ();
			// ResetScrollbar compares the surface width with the control width, so it runs after
			// both widths are final.
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			// This runs after the surface height is set, because the mark size, the text offset
			// and the font size are all fractions of that height.
			DefineDimeStyle();
			coeff=1.0;
		}
		/// <summary>
		/// Pixel layout: coeff is fixed at 1, so drawing units are pixels. The surface takes the
		/// given width whether it is narrower or wider than the control, and ResetScrollbar enables
		/// the bar only in the wider case.
		/// </summary>
		public void Initialize(
			int width,
			Color ColorBack,
			Color ColorAct, 
			Color ColorSel,
			bool scroll
			)
		{
			// When scroll is false the bar's height becomes 0, so the surface gets the full
			// control height and ResetScrollbar hides the bar. No code in this control sets the
			// height back, so later Initialize calls and resizes keep it hidden.
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Location=new Point(0,0);
			coeff=1.0;
			if(width>this.Width)
			{
				pictDraw.Width=width;
			}
			else
			{
				pictDraw.Width=width;
			}
			pictDraw.Height=this.Height-hScroll.Height;
			pictDraw.Parent=this;
			// The colour overloads call SetColors where the other overloads call RebuildBitmaps.
			pictDraw.SetColors (ColorBack,ColorAct,ColorSel);
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}
		/// <summary>
		/// Scaled layout with colours. coeff maps RealHeight onto the surface height, and the
		/// surface is widened to coeff*RealWidth when that exceeds the control width. coeff here is
		/// computed from the surface height as it is on entry, before the new height is assigned
		/// below. The (RealWidth, RealHeight, scroll) overload assigns the height first.
		/// </summary>
		public void Initialize(
			double RealWidth,
			double RealHeight,
			Color ColorBack,
			Color ColorAct,
			Color ColorSel,
			bool scroll
			)
		{
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Location=new Point(0,0);
			coeff=(double)pictDraw.Height/RealHeight;
			// Convert.ToInt32 rounds to the nearest integer and sends halves to the even
			// neighbour. A RealHeight of 0 makes coeff infinite or NaN, and this conversion then
			// throws OverflowException.
			int dr=Convert.ToInt32(coeff*RealWidth);
			if(dr>this.Width)
			{
				pictDraw.Width=dr;
			}
			else
			{
				pictDraw.Width=this.Width;
			}
			pictDraw.Height=this.Height-hScroll.Height;
			pictDraw.Parent=this;
			pictDraw.SetColors (ColorBack,ColorAct,ColorSel);
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}
		
		/// <summary>
		/// Colours only: the surface matches the control and coeff is left unchanged, so a scale
		/// set earlier survives this call.
		/// </summary>
		public void Initialize(
			Color ColorBack,
			Color ColorAct,
			Color ColorSel,
			bool scroll)
		{
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Location=new Point(0,0);
			pictDraw.Width=this.Width;
			pictDraw.Height=this.Height-hScroll.Height;
			pictDraw.Parent=this;
			pictDraw.SetColors (ColorBack,ColorAct,ColorSel);
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}
		/// <summary>
		/// Same sizing as the (width, colours, scroll) overload, but it rebuilds the bitmaps
		/// instead of setting colours.
		/// </summary>
		public void Initialize(
			int width,
			bool scroll
			)
		{
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Location=new Point(0,0);
			coeff=1.0;
			if(width>this.Width)
			{
				pictDraw.Width=width;
			}
			else
			{
				pictDraw.Width=width;
			}
			pictDraw.Height=this.Height-hScroll.Height;
			pictDraw.Parent=this;
			pictDraw.RebuildBitmaps ();
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}
		/// <summary>
		/// Fits RealHeight to the surface: the height is fixed first, then coeff = height /
		/// RealHeight. Example: a 365×221 control with a 19-pixel bar gives a height of 202, and
		/// RealHeight 101 gives coeff 2. RealWidth 500 then gives 1000 pixels, which is wider than
		/// 365, so the surface becomes 1000 wide and ResetScrollbar enables the bar. With RealWidth
		/// 100 the result is 200, which is not wider, so the surface keeps the control width.
		/// </summary>
		public void Initialize(
			double RealWidth,
			double RealHeight,
			bool scroll)
		{
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Height=this.Height-hScroll.Height;
			coeff=(double)pictDraw.Height/RealHeight;
			int dr=Convert.ToInt32(coeff*RealWidth);
			if(dr>this.Width)
			{
				pictDraw.Width=dr;
			}
			else
			{
				pictDraw.Width=this.Width;
			}
			pictDraw.Location=new Point(0,0);
			pictDraw.Parent=this;
			pictDraw.RebuildBitmaps ();
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}
		/// <summary>
		/// Height-only scaling: coeff fits RealHeight to the surface height and the width always
		/// equals the control's. ResetScrollbar therefore never finds the surface wider than the
		/// control and leaves the bar disabled.
		/// </summary>
		public void Initialize(
			double RealHeight,
			bool scroll)
		{
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Height=this.Height-hScroll.Height;
			coeff=(double)pictDraw.Height/RealHeight;
			pictDraw.Width=this.Width;
			pictDraw.Location=new Point(0,0);
			pictDraw.Parent=this;
			pictDraw.RebuildBitmaps ();
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}
		/// <summary>
		/// Adds colours to the height-only form. As in the (RealWidth, RealHeight, colours)
		/// overload, coeff is read from the surface height before this call assigns the new height.
		/// </summary>
		public void Initialize(
			double RealHeight,
			Color ColorBack,
			Color ColorAct,
			Color ColorSel,
			bool scroll
			)
		{
			if(!scroll)
				hScroll.Height=0;
			pictDraw.BackgroundImage=null;
			pictDraw.Location=new Point(0,0);
			coeff=(double)pictDraw.Height/RealHeight;
			
			pictDraw.Width=this.Width;
			pictDraw.Height=this.Height-hScroll.Height;
			pictDraw.Parent=this;
			pictDraw.SetColors (ColorBack,ColorAct,ColorSel);
			ResetScrollbar ();
			hScroll.Location=new Point(0,pictDraw.Height);
			hScroll.Width=this.Width;
			DefineDimeStyle();
		}

		/// <summary>
		/// Sets the surface width and moves it back to the left edge. It calls neither
		/// RebuildBitmaps nor ResetScrollbar, and coeff is untouched, so the scrollbar keeps
		/// whatever state the last Initialize left.
		/// </summary>
		public void InitDrawSurfWidth(
			int width)
		{
			pictDraw.Width=width;
			pictDraw.Location=new Point(0,0);
		}
	
		/// <summary>
		/// Derives the dimension style from the surface height using integer division. Example: a
		/// height of 200 gives marks of 10 pixels, a text offset of 11 and a 12-point Arial font. A
		/// height under 16 gives a font size of 0, which the Font constructor rejects with
		/// ArgumentException. Each call creates a new Font and Pen for the style.
		/// </summary>
		private void DefineDimeStyle()
		{
			if(dimeStyle!=null)
			{
				dimeStyle.MarkHeight=pictDraw.Height/20;
				dimeStyle.IfExtLine=true;
				dimeStyle.TxtOffset=pictDraw.Height/17;
				dimeStyle.TxtFont=new Font("Arial",pictDraw.Height/16);
				dimeStyle.DimPen=new Pen(Color.Black,1);
				dimeStyle.TxtBrush=SystemBrushes.WindowText;
			}
		}

		/// <summary>
		/// The integer overloads multiply by coeff and round with Convert.ToInt32, which sends
		/// halves to the even neighbour. With coeff 1.5, 3 becomes 4.5 and then 4, while 5 becomes
		/// 7.5 and then 8. The line then goes to the base, overlay and mask bitmaps in turn, each
		/// with its own pen, and each Graphics is disposed before the next bitmap is opened.
		/// </summary>
		public void DrawLine(
			int x1,
			int y1,
			int x2,
			int y2,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			x2=Convert.ToInt32(coeff*x2);
			y2=Convert.ToInt32(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(BPenDraw,x1,y1,x2,y2);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(APenDraw, x1,y1,x2,y2);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(SPenDraw, x1,y1,x2,y2);
			g.Dispose();
		}
		/// <summary>
		/// Overlay bitmap only. DrawLineBack and DrawLineSel do the same on the base and mask
		/// bitmaps.
		/// </summary>
		public void DrawLineAct(
			int x1,
			int y1,
			int x2,
			int y2,
			Pen PenDraw)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			x2=Convert.ToInt32(coeff*x2);
			y2=Convert.ToInt32(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(PenDraw, x1,y1,x2,y2);
			g.Dispose();
		}
		public void DrawLineBack(
			int x1,
			int y1,
			int x2,
			int y2,
			Pen PenDraw)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			x2=Convert.ToInt32(coeff*x2);
			y2=Convert.ToInt32(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(PenDraw,x1,y1,x2,y2);
			g.Dispose();
		}
		public void DrawLineSel(
			int x1,
			int y1,
			int x2,
			int y2,
			Pen PenDraw)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			x2=Convert.ToInt32(coeff*x2);
			y2=Convert.ToInt32(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(PenDraw, x1,y1,x2,y2);
			g.Dispose();
		}
		/// <summary>
		/// The double overloads keep sub-pixel precision: coordinates are scaled and cast to float
		/// without rounding. For example, x1 1.25 with coeff 2 starts at 2.5, and GDI+ does the
		/// rasterising.
		/// </summary>
		public void DrawLine(
			double x1,
			double y1,
			double x2,
			double y2,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			float X1,X2,Y1,Y2;
			X1=(float)(coeff*x1);
			X2=(float)(coeff*x2);
			Y1=(float)(coeff*y1);
			Y2=(float)(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(BPenDraw,X1,Y1,X2, Y2);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(APenDraw, X1,Y1,X2, Y2);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(SPenDraw, X1,Y1,X2, Y2);
			g.Dispose();
		}
		public void DrawLineAct(
			double x1,
			double y1,
			double x2,
			double y2,
			Pen PenDraw
			)
		{
			float X1,X2,Y1,Y2;
			X1=(float)(coeff*x1);
			X2=(float)(coeff*x2);
			Y1=(float)(coeff*y1);
			Y2=(float)(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(PenDraw, X1,Y1,X2, Y2);
			g.Dispose();
		}
		public void DrawLineBack(
			double x1,
			double y1,
			double x2,
			double y2,
			Pen PenDraw
			)
		{
			float X1,X2,Y1,Y2;
			X1=(float)(coeff*x1);
			X2=(float)(coeff*x2);
			Y1=(float)(coeff*y1);
			Y2=(float)(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(PenDraw,X1,Y1,X2, Y2);
			g.Dispose();
		}
		public void DrawLineSel(
			double x1,
			double y1,
			double x2,
			double y2,
			Pen PenDraw
			)
		{
			float X1,X2,Y1,Y2;
			X1=(float)(coeff*x1);
			X2=(float)(coeff*x2);
			Y1=(float)(coeff*y1);
			Y2=(float)(coeff*y2);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(PenDraw, X1,Y1,X2, Y2);
			g.Dispose();
		}
		//-Rectangle
		public void DrawRectangle(
			int x1,
			int y1,
			int width,
			int height,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			// x1, y1 give the top-left corner and width, height the size, each scaled and rounded
			// on its own. The right edge can therefore differ by a pixel from a scaled x1+width.
			// With coeff 1.5, x1 1 and width 1 both round to 2, so the edge lands at 4, whereas 2
			// × 1.5 = 3.
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawRectangle(BPenDraw,x1,y1,width,height);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawRectangle(APenDraw, x1,y1,width,height);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawRectangle(SPenDraw, x1,y1,width,height);
			g.Dispose();
			
		}
		/// <summary>
		/// Base, overlay and mask variants of the rectangle follow, each scaling exactly as above
		/// and touching a single bitmap.
		/// </summary>
		public void DrawRectangleBack(
			int x1,
			int y1,
			int width,
			int height,
			Pen PenDraw
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawRectangle(PenDraw,x1,y1,width,height);
			g.Dispose();
		}
		public void DrawRectangleAct(
			int x1,
			int y1,
			int width,
			int height,
			Pen PenDraw
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawRectangle(PenDraw,x1,y1,width,height);
			g.Dispose();
		}
		public void DrawRectangleSel(
			int x1,
			int y1,
			int width,
			int height,
			Pen PenDraw
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawRectangle(PenDraw,x1,y1,width,height);
			g.Dispose();
		}
		public void DrawRectangle(
			double x1,
			double y1,
			double width,
			double height,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawRectangle(BPenDraw,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawRectangle(APenDraw, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawRectangle(SPenDraw, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		
	
		public void DrawRectangleBack(
			double x1,
			double y1,
			double width,
			double height,
			Pen PenDraw
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawRectangle(PenDraw,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		public void DrawRectangleAct(
			double x1,
			double y1,
			double width,
			double height,
			Pen PenDraw
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawRectangle(PenDraw,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		public void DrawRectangleSel(
			double x1,
			double y1,
			double width,
			double height,
			Pen PenDraw
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawRectangle(PenDraw,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		//-Filled Rectangle
		public void DrawFilledRect(
			int x1,
			int y1,
			int width,
			int height,
			Brush BrushBack,
			Brush BrushAct,
			Brush BrushSel
			)
		{
			// Same scaling as DrawRectangle, but each bitmap's interior is painted with its own
			// brush instead of outlined.
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.FillRectangle(BrushBack,x1,y1,width,height);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.FillRectangle(BrushAct, x1,y1,width,height);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.FillRectangle(BrushSel, x1,y1,width,height);
			g.Dispose();
		}
		public void DrawFilledRecteBack(
			int x1,
			int y1,
			int width,
			int height,
			Brush BrushBack
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.FillRectangle(BrushBack,x1,y1,width,height);
			g.Dispose();
		}
		public void DrawFilledRectAct(
			int x1,
			int y1,
			int width,
			int height,
			Brush BrushAct
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.FillRectangle(BrushAct,x1,y1,width,height);
			g.Dispose();
		}
		public void DrawFilledRectSel(
			int x1,
			int y1,
			int width,
			int height,
			Brush BrushSel
			)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.FillRectangle(BrushSel, x1,y1,width,height);
			g.Dispose();
		}
		public void DrawFilledRect(
			double x1,
			double y1,
			double width,
			double height,
			Brush BrushBack,
			Brush BrushAct,
			Brush BrushSel
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.FillRectangle(BrushBack,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.FillRectangle(BrushAct, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.FillRectangle(BrushSel, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		public void DrawFilledRecteBack(
			double x1,
			double y1,
			double width,
			double height,
			Brush BrushBack
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.FillRectangle(BrushBack,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		public void DrawFilledRectAct(
			double x1,
			double y1,
			double width,
			double height,
			Brush BrushAct
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.FillRectangle(BrushAct,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		public void DrawFilledRectSel(
			double x1,
			double y1,
			double width,
			double height,
			Brush BrushSel
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.FillRectangle(BrushSel, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		//-Ellipse
		public void DrawEllipse(
			int x1,
			int y1,
			int width,
			int height,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			// x1, y1, width and height describe the ellipse's bounding box, not its centre; the
			// curve touches all four sides of that box.
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawEllipse(BPenDraw,x1,y1,width,height);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawEllipse(APenDraw, x1,y1,width,height);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawEllipse(SPenDraw, x1,y1,width,height);
			g.Dispose();
		}
		public void DrawEllipseBack(
			int x1,
			int y1,
			int width,
			int height,
			Pen PenDraw)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawEllipse(PenDraw,x1,y1,width ,height);
			g.Dispose();
		}
		public void DrawEllipseAct(
			int x1,
			int y1,
			int width,
			int height,
			Pen PenDraw)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawEllipse(PenDraw, x1,y1,width ,height);
			g.Dispose();
		}
		public void DrawEllipseSel(
			int x1,
			int y1,
			int width,
			int height,
			Pen PenDraw)
		{
			x1=Convert.ToInt32(coeff*x1);
			y1=Convert.ToInt32(coeff*y1);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawEllipse(PenDraw, x1,y1,width ,height);
			g.Dispose();
		}
		public void DrawEllipse(
			double x1,
			double y1,
			double width,
			double height,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawEllipse(BPenDraw,X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawEllipse(APenDraw, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawEllipse(SPenDraw, X1,Y1,WIDTH,HEIGHT);
			g.Dispose();
		}
		public void DrawEllipseBack(
			double x1,
			double y1,
			double width,
			double height,
			Pen PenDraw)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawEllipse(PenDraw,X1,Y1,WIDTH ,HEIGHT);
			g.Dispose();
		}
		public void DrawEllipseAct(
			double x1,
			double y1,
			double width,
			double height,
			Pen PenDraw)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawEllipse(PenDraw,X1,Y1,WIDTH ,HEIGHT);
			g.Dispose();
		}
		public void DrawEllipseSel(
			double x1,
			double y1,
			double width,
			double height,
			Pen PenDraw)
		{
			float X1,Y1,WIDTH,HEIGHT;
			X1=(float)(coeff*x1);
			Y1=(float)(coeff*y1);
			WIDTH=(float)(coeff*width);
			HEIGHT=(float)(coeff*height);
			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawEllipse(PenDraw,  X1,Y1,WIDTH ,HEIGHT);
			g.Dispose();
		}
		//-Circle
		public void DrawCircle(
			int x1,
			int y1,
			int radius,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			// x1, y1 is the top-left of the bounding square, not the centre. DrawCircle(10, 10, 5,
			// ...) covers 10 to 20 on each axis and is centred at (15, 15) before scaling. In the
			// integer overloads the diameter 2*radius is formed first and then scaled and rounded
			// as a whole.
			DrawEllipse(x1,y1,2*radius,2*radius,BPenDraw,APenDraw,SPenDraw);
		}
		public void DrawCircleBack(
			int x1,
			int y1,
			int radius,
			Pen PenDraw)
		{
			DrawEllipseBack(x1,y1,2*radius,2*radius,PenDraw);
		}
		public void DrawCircleAct(
			int x1,
			int y1,
			int radius,
			Pen PenDraw)
		{
			DrawEllipseAct(x1,y1,2*radius,2*radius,PenDraw);
		}
		public void DrawCircleSel(
			int x1,
			int y1,
			int radius,
			Pen PenDraw)
		{
			DrawEllipseSel(x1,y1,2*radius,2*radius,PenDraw);
		}
		public void DrawCircle(
			double x1,
			double y1,
			double radius,
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw
			)
		{
			// Same bounding-square convention; the scaling and the float conversion happen in
			// DrawEllipse.
			DrawEllipse(x1,y1,2*radius,2*radius,BPenDraw,APenDraw,SPenDraw);
		}
		public void DrawCircleBack(
			double x1,
			double y1,
			double radius,
			Pen PenDraw)
		{
			DrawEllipseBack(x1,y1,2*radius,2*radius,PenDraw);
		}
		public void DrawCircleAct(
			double x1,
			double y1,
			double radius,
			Pen PenDraw)
		{
			DrawEllipseAct(x1,y1,2*radius,2*radius,PenDraw);
		}
		public void DrawCircleSel(
			double x1,
			double y1,
			double radius,
			Pen PenDraw)
		{
			DrawEllipseSel(x1,y1,2*radius,2*radius,PenDraw);
		}
		//-DrawText
		public void DrawText(
			string text,
			string FontName,
			FontStyle FontStyl,
			int txtHeight,
			Brush txtBrush,
			int x,
			int y)
		{
			// Only the position is scaled: txtHeight becomes the font's em size in points as
			// passed, so text keeps its size whatever coeff is. The point is the top-left of the
			// text's layout box. This overload takes FontStyle before the height, while
			// DrawTextBack, DrawTextAct and DrawTextSel take the height first.
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			x=Convert.ToInt32(coeff*x);
			y=Convert.ToInt32(coeff*y);
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawString(text,Fnt,txtBrush,x,y );
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawString(text,Fnt,txtBrush,x,y );
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawString(text,Fnt,txtBrush,x,y );
			g.Dispose();
		}
		/// <summary>
		/// Base bitmap only; note the (text, FontName, txtHeight, FontStyl) argument order shared
		/// with the Act and Sel variants.
		/// </summary>
		public void DrawTextBack(
			string text,
			string FontName,
			int txtHeight,
			FontStyle FontStyl,
			Brush txtBrush,
			int x,
			int y)
		{
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			x=Convert.ToInt32(coeff*x);
			y=Convert.ToInt32(coeff*y);
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawString(text,Fnt,txtBrush,x,y );
			g.Dispose();
		}
		public void DrawTextAct(
			string text,
			string FontName,
			int txtHeight,
			FontStyle FontStyl,
			Brush txtBrush,
			int x,
			int y)
		{
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			x=Convert.ToInt32(coeff*x);
			y=Convert.ToInt32(coeff*y);
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawString(text,Fnt,txtBrush,x,y );
			g.Dispose();
		}
		public void DrawTextSel(
			string text,
			string FontName,
			int txtHeight,
			FontStyle FontStyl,
			Brush txtBrush,
			int x,
			int y)
		{
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			x=Convert.ToInt32(coeff*x);
			y=Convert.ToInt32(coeff*y);
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawString(text,Fnt,txtBrush,x,y );
			g.Dispose();
		}
		/// <summary>
		/// Float position with no rounding; the single Font built here serves all three bitmaps.
		/// </summary>
		public void DrawText(
			string text,
			string FontName,
			FontStyle FontStyl,
			int txtHeight,
			Brush txtBrush,
			double x,
			double y)
		{
			float X,Y;
			X=(float)(coeff*x);
			Y=(float)(coeff*y);
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawString(text,Fnt,txtBrush,X,Y );
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawString(text,Fnt,txtBrush,X,Y );
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawString(text,Fnt,txtBrush,X,Y );
			g.Dispose();
		}
		public void DrawTextBack(
			string text,
			string FontName,
			int txtHeight,
			FontStyle FontStyl,
			Brush txtBrush,
			double x,
			double y)
		{
			float X,Y;
			X=(float)(coeff*x);
			Y=(float)(coeff*y);
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawString(text,Fnt,txtBrush,X,Y );
			g.Dispose();
		}
		public void DrawTextAct(
			string text,
			string FontName,
			int txtHeight,
			FontStyle FontStyl,
			Brush txtBrush,
			double x,
			double y)
		{
			float X,Y;
			X=(float)(coeff*x);
			Y=(float)(coeff*y);
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawString(text,Fnt,txtBrush,X,Y );
			g.Dispose();
		}
		public void DrawTextSel(
			string text,
			string FontName,
			int txtHeight,
			FontStyle FontStyl,
			Brush txtBrush,
			double x,
			double y)
		{
			float X,Y;
			X=(float)(coeff*x);
			Y=(float)(coeff*y);
			Graphics g;
			Font Fnt=new Font(FontName,txtHeight,FontStyl);
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawString(text,Fnt,txtBrush,X,Y);
			g.Dispose();
		}
		//-Polygon

		public void DrawPolygon(
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw,
			PointDraw[] PointTab)
		{
			// Each PointDraw is scaled and rounded to whole pixels with Convert.ToInt32 even
			// though its coordinates are doubles. The points form one closed figure in a
			// GraphicsPath, which is stroked on each bitmap with its own pen. AddPolygon joins the
			// last point back to the first, so the first point need not be repeated.
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawPath(BPenDraw, gpath);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawPath(APenDraw, gpath);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawPath(SPenDraw, gpath);
			g.Dispose();
		}
		/// <summary>
		/// Base-bitmap version. DrawPlolygonAct and DrawPlolygonSel below build the same path for
		/// the overlay and mask bitmaps.
		/// </summary>
		public void DrawPolygonBack(
			Pen PenDraw,
			PointDraw[] PointTab)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawPath(PenDraw, gpath);
			g.Dispose();
		}
		public void DrawPlolygonAct(
			Pen PenDraw,
			PointDraw[] PointTab)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawPath(PenDraw, gpath);
			g.Dispose();
		}
		public void DrawPlolygonSel(
			Pen PenDraw,
			PointDraw[] PointTab)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawPath(PenDraw, gpath);
			g.Dispose();
		}
		//Filling polygon
		public void DrawFilling(
			PointDraw[] PointTab,
			Brush BfillBrush,
			Brush AfillBrush,
			Brush SfillBrush
			)
		{
			// A null brush skips only its own bitmap, and the other two are still filled. For
			// example, DrawFilling(points, b, null, null) fills just the base bitmap.
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			if(BfillBrush!=null)
			{
				g.FillPath(BfillBrush, gpath);
			}
			g.Dispose();

			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			if(AfillBrush!=null)
			{
				g.FillPath(AfillBrush, gpath);
			}
			g.Dispose();

			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			if(SfillBrush!=null)
			{
				g.FillPath(SfillBrush, gpath);
			}
			g.Dispose();
		}
		/// <summary>
		/// Single-bitmap fills follow. Each one leaves its bitmap untouched when the brush is null.
		/// </summary>
		public void DrawFillingBack(
			PointDraw[] PointTab,
			Brush fillBrush)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			if(fillBrush!=null)
			{
				g.FillPath(fillBrush, gpath);
			}
			g.Dispose();
		}
		public void DrawFillingAct(
			Pen PenDraw,
			PointDraw[] PointTab,
			Brush fillBrush)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			if(fillBrush!=null)
			{
				g.FillPath(fillBrush, gpath);
			}
			g.Dispose();
		}
		public void DrawFillingSel(
			Pen PenDraw,
			PointDraw[] PointTab,
			Brush fillBrush)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			if(fillBrush!=null)
			{
				g.FillPath(fillBrush, gpath);
			}
			g.Dispose();
		}
		//-Drawing and filling of polygon
		public void DrawPolygFilled(
			Pen BPenDraw,
			Pen APenDraw,
			Pen SPenDraw,
			PointDraw[] PointTab,
			Brush BfillBrush,
			Brush AfillBrush,
			Brush SfillBrush
			)
		{
			// On each bitmap the fill comes before the outline, so the outline stays visible on
			// top. Only the brushes may be null; Graphics.DrawPath requires each pen.
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			if(BfillBrush!=null)
			{
				g.FillPath(BfillBrush, gpath);
			}
			g.DrawPath(BPenDraw, gpath);
			g.Dispose();
			
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			if(AfillBrush!=null)
			{
				g.FillPath(AfillBrush, gpath);
			}
			
			g.DrawPath(APenDraw, gpath);
			g.Dispose();
			
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			if(SfillBrush!=null)
			{
				g.FillPath(SfillBrush, gpath);
			}
			
			g.DrawPath(SPenDraw, gpath);
			g.Dispose();
			
		}
		/// <summary>
		/// Single-bitmap forms of fill-then-outline, with the same rule that only the brush may be
		/// null.
		/// </summary>
		public void DrawPolygFilledBack(
			Pen PenDraw,
			PointDraw[] PointTab,
			Brush fillBrush
			)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			if(fillBrush!=null)
			{
				g.FillPath(fillBrush, gpath);
			}
			g.DrawPath(PenDraw, gpath);
			g.Dispose();
		}
		public void DrawPolygFilledAct(
			Pen PenDraw,
			PointDraw[] PointTab,
			Brush fillBrush)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			if(fillBrush!=null)
			{
				g.FillPath(fillBrush, gpath);
			}
			g.DrawPath(PenDraw, gpath);
			g.Dispose();
		}
		public void DrawPolygFilledSel(
			Pen PenDraw,
			PointDraw[] PointTab,
			Brush fillBrush)
		{
			Graphics g;
			Point[] points=new Point[PointTab.Length];

			GraphicsPath gpath=new GraphicsPath();
			gpath.StartFigure();
			for(int i=0;i<PointTab.Length;i++)
			{
				points[i]=new Point(Convert.ToInt32(PointTab[i].X*coeff), Convert.ToInt32(PointTab[i].Y*coeff));
			}
			gpath.AddPolygon(points);
			gpath.CloseFigure();

			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			if(fillBrush!=null)
			{
				g.FillPath(fillBrush, gpath);
			}
			g.DrawPath(PenDraw, gpath);
			g.Dispose();
		}

		/// <summary>
		/// FillBitmaps resets the picture box's bitmaps, and Confirm then repaints so the cleared
		/// picture shows at once.
		/// </summary>
		public void ClearBmp()
		{
			pictDraw.FillBitmaps ();
			Confirm();
		}
		// Invoke Control's Paint Event Handler to display image on the screen.
		public void Confirm()
		{
			// The drawing methods only change the bitmaps; nothing they draw appears until this
			// runs.
			pictDraw.Invalidate();
		}
		/// <summary>
		/// Draws a horizontal dimension between x1 and x2 at height y: a dimension line offset by
		/// OffDimLine, two extension lines starting OffExtLine from y, a slanted tick at each end
		/// and a label centred above the line. Example with coeff 2 and MarkHeight 10: x1 10, x2
		/// 60, y 100, OffDimLine -10 and OffExtLine -2 give X1 20, X2 120, Y 200, OFD -20, OED -4,
		/// and the dimension line at Y1 180.
		/// </summary>
		public void DrawDimHoriz(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine)
		{
			// (int) truncates toward zero instead of rounding as the shape methods do, so 4.5
			// becomes 4 and -4.5 becomes -4. A dimension can sit a pixel away from a shape drawn
			// from the same numbers: 7.5 truncates to 7 here but rounds to 8 there.
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			// The dimension line overshoots each end by half a mark, away from the other end; in
			// the example Xs1 is 15 and Xs2 is 125. When x1 > x2 the signs swap, so the line still
			// overshoots outward.
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			// Each extension line starts at Y+OED and runs toward the dimension line; in the
			// example both run from 196 up to 175.
			int Ye1=Y+OED;
			// Math.Sign(OFD) is the sign of the offset, so the extension line ends half a mark past the
			// dimension line. A scaled OffDimLine that truncates to 0 gives sign 0, so the
			// extension line ends on the dimension line.
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			// The ticks are 45-degree strokes through each end of the dimension line, both rising
			// to the right. In the example the first runs from (15, 185) to (25, 175) and the
			// second from (115, 185) to (125, 175).
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(x1-x2);
			// The default label is the unscaled length formatted with G, so the example shows 50.
			// Any non-empty text replaces it.
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			// The label box is the font height plus a quarter tall, and the width estimate allows
			// one font height per character. If the span is shorter than that estimate, the box
			// widens to it and moves left by half the surplus, so it stays centred. In the example
			// a font height of 14 and the label 50 give an estimate of 28, which is narrower than
			// the 100-pixel span, so the box keeps x 20 and width 100.
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(X2-X1);
			if(rWidth<tWidth)
			{ tStartX-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			// The top is Y1 − font height − TxtOffset − addDist. With Y1 180, font height 14,
			// TxtOffset 11 and addDist 3 that is 152, and the box is 17 high, so its bottom sits
			// at 169, TxtOffset above the line.
			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			// The same five lines and the label go onto all three bitmaps, using the style's
			// single pen and brush for each.
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Base bitmap only, with the geometry of DrawDimHoriz(text, x1, x2, y, OffDimLine,
		/// OffExtLine).
		/// </summary>
		public void DrawDimHorizBack(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(X2-X1);
			if(rWidth<tWidth)
			{ tStartX-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			
		}
		/// <summary>
		/// Overlay bitmap only, with the same geometry as the all-bitmap form.
		/// </summary>
		public void DrawDimHorizAct(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(X2-X1);
			if(rWidth<tWidth)
			{ tStartX-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Mask bitmap only, with the same geometry as the all-bitmap form.
		/// </summary>
		public void DrawDimHorizSel(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine
			)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(X2-X1);
			if(rWidth<tWidth)
			{ tStartX-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Two-label form with no dimension line: only the two extension lines are drawn. Each ends
		/// in a V of two strokes whose tip is the line's start at Y+OED and whose arms rise half a
		/// mark above it. text1 labels the x1 end and defaults to 0, and text2 labels the x2 end
		/// and defaults to the length.
		/// </summary>
		public void DrawDimHoriz(
			string text1,
			string text2,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine
			)
		{
			// intMarkHeight is a twentieth of the length in drawing units. X2 and X4 lie that far
			// inside each end and serve only as the minimum widths of the two label boxes. Example
			// with coeff 1, x1 0 and x2 100: X2 is 5 and X4 is 95, so each box is at least 5 wide.
			double intMarkHeight=Math.Abs(x1-x2)/20;
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*(x1+intMarkHeight));
			int X3=(int)(coeff*x2);
			int X4=(int)(coeff*(x2-intMarkHeight));
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1=X1;
			int Xs2=X3;

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X3;
			int Ye3=Y+OED;
			int Ye4=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XbegBar1=X1-dimeStyle.MarkHeight/2;
			int XendBar1=X1+dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XbegBar2=X3-dimeStyle.MarkHeight/2;
			int XendBar2=X3+dimeStyle.MarkHeight/2;
			int YBar=Ye1-dimeStyle.MarkHeight/2;

			string dimText1=String.Format ("{0:G}",0);
			double dimLen2=Math.Abs(x1-x2);
			string dimText2=String.Format ("{0:G}",dimLen2);
			if(text1!="")
			{
				dimText1=text1;
			}
			if(text2!="")
			{
				dimText2=text2;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			
			int length=dimText1.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int X1Width=Math.Abs(X2-X1);
			// Each box widens to one font height per character if needed and is centred on its
			// end. With font height 14, the label 0 gives width 14 and a box from -7 to 7 around
			// X1 0. The label 100 gives width 42, a box from 79 to 121 around X3 100.
			if(X1Width<tWidth)
			{ 
				X1Width=tWidth;
			}
			Rectangle rectangle1=new Rectangle(Xs1-X1Width/2 ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, X1Width, dimeStyle.TxtFont.Height+addDist);

			
			length=dimText2.Length;
			tWidth=length*dimeStyle.TxtFont.Height;
			int X2Width=Math.Abs(X4-X3);
			if(X2Width<tWidth)
			{ 
				X2Width=tWidth;
			}
			Rectangle rectangle2=new Rectangle(Xs2-X2Width/2 ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, X2Width, dimeStyle.TxtFont.Height+addDist);

			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye3,Xe2,Ye4);
			g.DrawLine(dimeStyle.DimPen,XbegBar1,YBar,X1,Ye1);
			g.DrawLine(dimeStyle.DimPen,XendBar1,YBar,X1,Ye1);
			g.DrawLine(dimeStyle.DimPen,XbegBar2,YBar,X3,Ye3);
			g.DrawLine(dimeStyle.DimPen,XendBar2,YBar,X3,Ye3);
			g.DrawString(dimText1,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle1, tGorPos);
			g.DrawString(dimText2,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle2, tGorPos);
			g.Dispose();
			
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye3,Xe2,Ye4);
			g.DrawLine(dimeStyle.DimPen,XbegBar1,YBar,X1,Ye1);
			g.DrawLine(dimeStyle.DimPen,XendBar1,YBar,X1,Ye1);
			g.DrawLine(dimeStyle.DimPen,XbegBar2,YBar,X3,Ye3);
			g.DrawLine(dimeStyle.DimPen,XendBar2,YBar,X3,Ye3);
			g.DrawString(dimText1,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle1, tGorPos);
			g.DrawString(dimText2,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle2, tGorPos);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye3,Xe2,Ye4);
			g.DrawLine(dimeStyle.DimPen,XbegBar1,YBar,X1,Ye1);
			g.DrawLine(dimeStyle.DimPen,XendBar1,YBar,X1,Ye1);
			g.DrawLine(dimeStyle.DimPen,XbegBar2,YBar,X3,Ye3);
			g.DrawLine(dimeStyle.DimPen,XendBar2,YBar,X3,Ye3);
			g.DrawString(dimText1,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle1, tGorPos);
			g.DrawString(dimText2,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle2, tGorPos);
			g.Dispose();
		}

		/// <summary>
		/// Draws the same as DrawDimHoriz without regId, and also registers two regions in pixel
		/// coordinates at index regId through addRegionUnScaled: one around the dimension and one
		/// around the label. Its label box is sized differently: it uses 0.65 font heights per
		/// character and is always recentred on the span, so it can come out narrower than the span
		/// as well as wider.
		/// </summary>
		public void DrawDimHoriz(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine,
			int regId)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			// The first region starts at Xs1 and is Xs2 − Xs1 + 1 wide. Its top is the smallest y
			// among the extension and tick ends, and its height is Ye4 − Ye3, the extension line's
			// length. With the DrawDimHoriz example this gives x 15, width 111, top 175 and height
			// 21.
			int indeks=regId;
			int ssss=Xs1;
			addRegionUnScaled(
				indeks,
				ssss,
				MinValue(Ye1, Ye2, Y1, YsB1, YeB1),
				(Xs2-Xs1+1),
				Math.Abs(Ye4-Ye3)
				);

			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2)
			{
				tStartX=X1;
			} 
			else 
			{
				tStartX=X2;
			}
			int length=dimText.Length;
			// Example: the label 50 with font height 14 gives (int)(2 × 14 × 0.65) = 18. Against a
			// 100-pixel span the start shifts by −(18 − 100) / 2 = 41, so tStartX is 61 and the
			// 18-wide box is centred at 70, mid-span.
			int tWidth=(int)(length*dimeStyle.TxtFont.Height*0.65);
			int rWidth=Math.Abs(X2-X1);
			int ppp=tWidth;
			tStartX-=(tWidth-rWidth)/2;
			rWidth=tWidth;

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);

			// The second region is exactly the label box and is registered under the same regId as
			// the dimension region.
			addRegionUnScaled(
				regId,
				tStartX,
				Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist,
				ppp,
				(dimeStyle.TxtFont.Height+addDist)
				);

			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Base bitmap only, with both regions registered exactly as in the all-bitmap form.
		/// </summary>
		public void DrawDimHorizBack(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine,
			int regId)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			int indeks=regId;
			int ssss=Xs1;
			addRegionUnScaled(
				indeks,
				ssss,
				MinValue(Ye1, Ye2, Y1, YsB1, YeB1),
				(Xs2-Xs1+1),
				Math.Abs(Ye4-Ye3)
				);

			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=(int)(length*dimeStyle.TxtFont.Height*0.65);
			int rWidth=Math.Abs(X2-X1);
			int ppp=tWidth;
			tStartX-=(tWidth-rWidth)/2;
			rWidth=tWidth;

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);


			addRegionUnScaled(
				regId,
				tStartX,
				Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist,
				ppp,
				(dimeStyle.TxtFont.Height+addDist)
				);

			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			
			
		}
		/// <summary>
		/// Overlay bitmap only, with the same regions and geometry.
		/// </summary>
		public void DrawDimHorizAct(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine,
			int regId)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			int indeks=regId;
			int ssss=Xs1;
			addRegionUnScaled(
				indeks,
				ssss,
				MinValue(Ye1, Ye2, Y1, YsB1, YeB1),
				(Xs2-Xs1+1),
				Math.Abs(Ye4-Ye3)
				);

			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=(int)(length*dimeStyle.TxtFont.Height*0.65);
			int rWidth=Math.Abs(X2-X1);
			int ppp=tWidth;
			tStartX-=(tWidth-rWidth)/2;
			rWidth=tWidth;

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);


			addRegionUnScaled(
				regId,
				tStartX,
				Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist,
				ppp,
				(dimeStyle.TxtFont.Height+addDist)
				);

			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;

			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Mask bitmap only, with the same regions and geometry.
		/// </summary>
		public void DrawDimHorizSel(
			string text,
			double x1,
			double x2,
			double y,
			double OffDimLine,
			double OffExtLine,
			int regId)
		{
			int X1=(int)(coeff*x1);
			int X2=(int)(coeff*x2);
			int Y=(int)(coeff*y);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Xs1,Xs2;
			if(x1<x2)
			{
				Xs1=X1-dimeStyle.MarkHeight/2;
				Xs2=X2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Xs1=X1+dimeStyle.MarkHeight/2;
				Xs2=X2-dimeStyle.MarkHeight/2;
			}

			int Y1=Y+OFD;
			
			int Xe1=X1;
			int Ye1=Y+OED;
			int Ye2=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Xe2=X2;
			int Ye4=Y+OED;
			int Ye3=Y1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;

			// в начале выносной линии

			int XsB1=X1-dimeStyle.MarkHeight/2;
			int YsB1=Y1+dimeStyle.MarkHeight/2;
			int XeB1=X1+dimeStyle.MarkHeight/2;
			int YeB1=Y1-dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X2+dimeStyle.MarkHeight/2;
			int YsB2=Y1-dimeStyle.MarkHeight/2;
			int XeB2=X2-dimeStyle.MarkHeight/2;
			int YeB2=Y1+dimeStyle.MarkHeight/2;
			
			int indeks=regId;
			int ssss=Xs1;
			addRegionUnScaled(
				indeks,
				ssss,
				MinValue(Ye1, Ye2, Y1, YsB1, YeB1),
				(Xs2-Xs1+1),
				Math.Abs(Ye4-Ye3)
				);

			double dimLen=Math.Abs(x1-x2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartX;
			if(X1<X2){tStartX=X1;} else {tStartX=X2;}
			int length=dimText.Length;
			int tWidth=(int)(length*dimeStyle.TxtFont.Height*0.65);
			int rWidth=Math.Abs(X2-X1);
			int ppp=tWidth;
			tStartX-=(tWidth-rWidth)/2;
			rWidth=tWidth;

			Rectangle rectangle=new Rectangle(tStartX ,Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);


			addRegionUnScaled(
				regId,
				tStartX,
				Y1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist,
				ppp,
				(dimeStyle.TxtFont.Height+addDist)
				);

			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
	
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.DrawLine(dimeStyle.DimPen,Xs1,Y1,Xs2,Y1);
			g.DrawLine(dimeStyle.DimPen,Xe1,Ye1,Xe1,Ye2);
			g.DrawLine(dimeStyle.DimPen,Xe2,Ye4,Xe2,Ye3);
			g.DrawLine(dimeStyle.DimPen,XsB1,YsB1,XeB1,YeB1);
			g.DrawLine(dimeStyle.DimPen,XeB2,YeB2,XsB2,YsB2);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}

		/// <summary>
		/// Vertical counterpart of DrawDimHoriz: the dimension runs from y1 to y2 at x. Points are
		/// computed in a frame turned by RotateTransform(-90), where a world point (u, v) lands on
		/// the bitmap at (v, −u). Storing Y as −coeff·y undoes that minus, so world (Ys, X) appears
		/// at bitmap x = X and bitmap y = coeff·y. Example with coeff 1 and y1 10: Y1 is −10, and a
		/// point drawn at (−10, X1) lands at (X1, 10).
		/// </summary>
		public void DrawDimVert(
			string text,
			double y1,
			double y2,
			double x,
			double OffDimLine,
			double OffExtLine)
		{
			int Y1=-(int)(coeff*y1);
			int Y2=-(int)(coeff*y2);
			int X=(int)(coeff*x);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Ys1,Ys2;
			// Y1 < Y2 compares the negated values, so this branch runs when y1 > y2. Either way,
			// the line overshoots both ends by half a mark.
			if(Y1<Y2)
			{
				Ys1=Y1-dimeStyle.MarkHeight/2;
				Ys2=Y2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Ys1=Y1+dimeStyle.MarkHeight/2;
				Ys2=Y2-dimeStyle.MarkHeight/2;
			}

			// X1, which is X + OFD, is the dimension line's bitmap x. The extension lines run from
			// X + OED to half a mark past it, as in the horizontal form.
			int X1=X+OFD;
			
			int Xe1=X+OED;
			int Ye1=Y1;
			// Sign of OFD, as in the horizontal version; a scaled offset of 0 also gives sign 0
			// here.
			int Xe2=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Ye3=Y2;
			int Xe3=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			int Xe4=X+OED;

			// в начале выносной линии

			int XsB1=X1+dimeStyle.MarkHeight/2;
			int YsB1=Y2-dimeStyle.MarkHeight/2;
			int XeB1=X1-dimeStyle.MarkHeight/2;
			int YeB1=Y2+dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X1-dimeStyle.MarkHeight/2;
			int YsB2=Y1+dimeStyle.MarkHeight/2;
			int XeB2=X1+dimeStyle.MarkHeight/2;
			int YeB2=Y1-dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(y1-y2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartY;
			if(Y1<Y2){tStartY=Y1;} else {tStartY=Y2;}
			int length=dimText.Length;
			// The label box is built in the rotated frame: it lies along the dimension and is
			// centred on the span like the horizontal label. Its cross position, X1 − font height
			// − TxtOffset − addDist, becomes bitmap x, so the text sits on the smaller-x side of
			// the line and reads from bottom to top.
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(Y2-Y1);
			if(rWidth<tWidth)
			{ tStartY-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartY ,X1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			// The rotation must be set before anything is drawn. Each bitmap gets a fresh
			// Graphics, so the rotation is applied again for every bitmap.
			g.RotateTransform(-90);
			g.DrawLine(dimeStyle.DimPen,Ys1,X1,Ys2,X1);
			g.DrawLine(dimeStyle.DimPen,Ye1,Xe1,Ye1,Xe2);
			g.DrawLine(dimeStyle.DimPen,Ye3,Xe4,Ye3,Xe3);
			g.DrawLine(dimeStyle.DimPen,YeB2,XeB2,YsB2,XsB2);
			g.DrawLine(dimeStyle.DimPen,YsB1,XsB1,YeB1,XeB1);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			

			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.RotateTransform(-90);
			g.DrawLine(dimeStyle.DimPen,Ys1,X1,Ys2,X1);
			g.DrawLine(dimeStyle.DimPen,Ye1,Xe1,Ye1,Xe2);
			g.DrawLine(dimeStyle.DimPen,Ye3,Xe4,Ye3,Xe3);
			g.DrawLine(dimeStyle.DimPen,YeB2,XeB2,YsB2,XsB2);
			g.DrawLine(dimeStyle.DimPen,YsB1,XsB1,YeB1,XeB1);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.RotateTransform(-90);
			g.DrawLine(dimeStyle.DimPen,Ys1,X1,Ys2,X1);
			g.DrawLine(dimeStyle.DimPen,Ye1,Xe1,Ye1,Xe2);
			g.DrawLine(dimeStyle.DimPen,Ye3,Xe4,Ye3,Xe3);
			g.DrawLine(dimeStyle.DimPen,YeB2,XeB2,YsB2,XsB2);
			g.DrawLine(dimeStyle.DimPen,YsB1,XsB1,YeB1,XeB1);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Base bitmap only, with the same rotated geometry.
		/// </summary>
		public void DrawDimVertBack(
			string text,
			double y1,
			double y2,
			double x,
			double OffDimLine,
			double OffExtLine)
		{
			int Y1=-(int)(coeff*y1);
			int Y2=-(int)(coeff*y2);
			int X=(int)(coeff*x);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Ys1,Ys2;
			if(Y1<Y2)
			{
				Ys1=Y1-dimeStyle.MarkHeight/2;
				Ys2=Y2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Ys1=Y1+dimeStyle.MarkHeight/2;
				Ys2=Y2-dimeStyle.MarkHeight/2;
			}

			int X1=X+OFD;
			
			int Xe1=X+OED;
			int Ye1=Y1;
			int Xe2=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Ye3=Y2;
			int Xe3=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			int Xe4=X+OED;

			// в начале выносной линии

			int XsB1=X1+dimeStyle.MarkHeight/2;
			int YsB1=Y2-dimeStyle.MarkHeight/2;
			int XeB1=X1-dimeStyle.MarkHeight/2;
			int YeB1=Y2+dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X1-dimeStyle.MarkHeight/2;
			int YsB2=Y1+dimeStyle.MarkHeight/2;
			int XeB2=X1+dimeStyle.MarkHeight/2;
			int YeB2=Y1-dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(y1-y2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartY;
			if(Y1<Y2){tStartY=Y1;} else {tStartY=Y2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(Y2-Y1);
			if(rWidth<tWidth)
			{ tStartY-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartY ,X1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetBaseBitmap());
			g.RotateTransform(-90);
			g.DrawLine(dimeStyle.DimPen,Ys1,X1,Ys2,X1);
			g.DrawLine(dimeStyle.DimPen,Ye1,Xe1,Ye1,Xe2);
			g.DrawLine(dimeStyle.DimPen,Ye3,Xe4,Ye3,Xe3);
			g.DrawLine(dimeStyle.DimPen,YeB2,XeB2,YsB2,XsB2);
			g.DrawLine(dimeStyle.DimPen,YsB1,XsB1,YeB1,XeB1);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();			
		}
		/// <summary>
		/// Overlay bitmap only, with the same rotated geometry.
		/// </summary>
		public void DrawDimVertAct(
			string text,
			double y1,
			double y2,
			double x,
			double OffDimLine,
			double OffExtLine)
		{
			int Y1=-(int)(coeff*y1);
			int Y2=-(int)(coeff*y2);
			int X=(int)(coeff*x);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Ys1,Ys2;
			if(Y1<Y2)
			{
				Ys1=Y1-dimeStyle.MarkHeight/2;
				Ys2=Y2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Ys1=Y1+dimeStyle.MarkHeight/2;
				Ys2=Y2-dimeStyle.MarkHeight/2;
			}

			int X1=X+OFD;
			
			int Xe1=X+OED;
			int Ye1=Y1;
			int Xe2=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Ye3=Y2;
			int Xe3=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			int Xe4=X+OED;

			// в начале выносной линии

			int XsB1=X1+dimeStyle.MarkHeight/2;
			int YsB1=Y2-dimeStyle.MarkHeight/2;
			int XeB1=X1-dimeStyle.MarkHeight/2;
			int YeB1=Y2+dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X1-dimeStyle.MarkHeight/2;
			int YsB2=Y1+dimeStyle.MarkHeight/2;
			int XeB2=X1+dimeStyle.MarkHeight/2;
			int YeB2=Y1-dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(y1-y2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartY;
			if(Y1<Y2){tStartY=Y1;} else {tStartY=Y2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(Y2-Y1);
			if(rWidth<tWidth)
			{ tStartY-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartY ,X1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;
			g=Graphics.FromImage(pictDraw.GetOverlayBitmap());
			g.RotateTransform(-90);
			g.DrawLine(dimeStyle.DimPen,Ys1,X1,Ys2,X1);
			g.DrawLine(dimeStyle.DimPen,Ye1,Xe1,Ye1,Xe2);
			g.DrawLine(dimeStyle.DimPen,Ye3,Xe4,Ye3,Xe3);
			g.DrawLine(dimeStyle.DimPen,YeB2,XeB2,YsB2,XsB2);
			g.DrawLine(dimeStyle.DimPen,YsB1,XsB1,YeB1,XeB1);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Mask bitmap only, with the same rotated geometry.
		/// </summary>
		public void DrawDimVertSel(
			string text,
			double y1,
			double y2,
			double x,
			double OffDimLine,
			double OffExtLine)
		{
			int Y1=-(int)(coeff*y1);
			int Y2=-(int)(coeff*y2);
			int X=(int)(coeff*x);
			int OFD=(int)(coeff*OffDimLine);
			int OED=(int)(coeff*OffExtLine);

			int Ys1,Ys2;
			if(Y1<Y2)
			{
				Ys1=Y1-dimeStyle.MarkHeight/2;
				Ys2=Y2+dimeStyle.MarkHeight/2;
			}
			else
			{
				Ys1=Y1+dimeStyle.MarkHeight/2;
				Ys2=Y2-dimeStyle.MarkHeight/2;
			}

			int X1=X+OFD;
			
			int Xe1=X+OED;
			int Ye1=Y1;
			int Xe2=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			
			int Ye3=Y2;
			int Xe3=X1+Math.Sign(OFD)*dimeStyle.MarkHeight/2;
			int Xe4=X+OED;

			// в начале выносной линии

			int XsB1=X1+dimeStyle.MarkHeight/2;
			int YsB1=Y2-dimeStyle.MarkHeight/2;
			int XeB1=X1-dimeStyle.MarkHeight/2;
			int YeB1=Y2+dimeStyle.MarkHeight/2;

			// в конце выносной линии

			int XsB2=X1-dimeStyle.MarkHeight/2;
			int YsB2=Y1+dimeStyle.MarkHeight/2;
			int XeB2=X1+dimeStyle.MarkHeight/2;
			int YeB2=Y1-dimeStyle.MarkHeight/2;
			
			double dimLen=Math.Abs(y1-y2);
			string dimText=String.Format ("{0:G}",dimLen);
			if(text!="")
			{
				dimText=text;
			}
			int addDist=dimeStyle.TxtFont.Height/4;
			int tStartY;
			if(Y1<Y2){tStartY=Y1;} else {tStartY=Y2;}
			int length=dimText.Length;
			int tWidth=length*dimeStyle.TxtFont.Height;
			int rWidth=Math.Abs(Y2-Y1);
			if(rWidth<tWidth)
			{ tStartY-=(tWidth-rWidth)/2;
				rWidth=tWidth;
			}

			Rectangle rectangle=new Rectangle(tStartY ,X1-dimeStyle.TxtFont.Height-dimeStyle.TxtOffset-addDist, rWidth, dimeStyle.TxtFont.Height+addDist);
			StringFormat tGorPos=new StringFormat();
			tGorPos.Alignment=StringAlignment.Center;

			Graphics g;

			g=Graphics.FromImage(pictDraw.GetMaskBitmap());
			g.RotateTransform(-90);
			g.DrawLine(dimeStyle.DimPen,Ys1,X1,Ys2,X1);
			g.DrawLine(dimeStyle.DimPen,Ye1,Xe1,Ye1,Xe2);
			g.DrawLine(dimeStyle.DimPen,Ye3,Xe4,Ye3,Xe3);
			g.DrawLine(dimeStyle.DimPen,YeB2,XeB2,YsB2,XsB2);
			g.DrawLine(dimeStyle.DimPen,YsB1,XsB1,YeB1,XeB1);
			g.DrawString(dimText,dimeStyle.TxtFont,dimeStyle.TxtBrush ,rectangle, tGorPos);
			g.Dispose();
		}
		/// <summary>
		/// Passes the index unchanged to HighlightCell; ChangeSelectRegion does the same with
		/// SelectCell.
		/// </summary>
		public void ChangeActiveRegion(int indeks)
		{
			pictDraw.HighlightCell(indeks);
		}
		public void ChangeSelectRegion(int indeks)
		{
			pictDraw.SelectCell (indeks);
		}
		// Event Handler of the selection event of pictDraw.
		// Passes the index of the chosen region on to the subscribers of EventSelectionChanged.
		public void ChangeSelReg(int indeks)
		{
			// The null check stops a selection with no subscribers from throwing a
			// NullReferenceException.
			if(EventSelectionChanged!=null)
			{
				EventSelectionChanged(indeks);
			}
		}
		// Method adds a rubber band region of pixel coordinates x,y and dimensions width and height
		// to pictDraw.
		public int addRegion(int x, int y, int width, int height)
		{
			// Scales and rounds the rectangle like the shape methods, so a region given in drawing
			// units lines up with shapes drawn from the same numbers. The overloads without an
			// index always return 1, and the indexed ones return the index passed in.
			x=Convert.ToInt32(coeff*x);
			y=Convert.ToInt32(coeff*y);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			pictDraw.AddCell(x,y,width,height);
			return 1;
		}
		public int addRegion(double x, double y, double width, double height)
		{
			int x1=Convert.ToInt32(coeff*x);
			int y1=Convert.ToInt32(coeff*y);
			int width1=Convert.ToInt32(coeff*width);
			int height1=Convert.ToInt32(coeff*height);
			pictDraw.AddCell(x1,y1,width1,height1);
			return 1;
		}
		public int addRegion(int indeks, int x, int y, int width, int height)
		{
			x=Convert.ToInt32(coeff*x);
			y=Convert.ToInt32(coeff*y);
			width=Convert.ToInt32(coeff*width);
			height=Convert.ToInt32(coeff*height);
			pictDraw.AddCellAt(indeks, x,y,width,height);
			return indeks;
		}
		/// <summary>
		/// Only the size is multiplied by coeff here; x and y are treated as pixels and just
		/// rounded. With coeff 2, (10.4, 20, 5, 5) registers a cell at (10, 20) sized 10 × 10.
		/// </summary>
		public int addRegionUnScaled(double x, double y, double width, double height)
		{
			int x1=Convert.ToInt32(x);
			int y1=Convert.ToInt32(y);
			int width1=Convert.ToInt32(coeff*width);
			int height1=Convert.ToInt32(coeff*height);
			pictDraw.AddCell(x1,y1,width1,height1);
			return 1;
		}
		/// <summary>
		/// Passes every value through unchanged. The dimension methods use it with coordinates they
		/// have already scaled and truncated.
		/// </summary>
		public int addRegionUnScaled(int indeks, int x, int y, int width, int height)
		{
			pictDraw.AddCellAt(indeks, x,y,width,height);
			return indeks;
		}
		/// <summary>
		/// Indexed double form, scaled and rounded like addRegion(x, y, width, height).
		/// </summary>
		public int addRegion(int indeks, double x, double y, double width, double height)
		{
			int x1=Convert.ToInt32(coeff*x);
			int y1=Convert.ToInt32(coeff*y);
			int width1=Convert.ToInt32(coeff*width);
			int height1=Convert.ToInt32(coeff*height);
			pictDraw.AddCellAt(indeks,x1,y1,width1,height1);
			return indeks;
		}
		// This method called by program when client wants to stop to receve from drawing area events 
		// information about rubber band regions whose coordinates should be permitted to change.
		public void delRegion()
		{
			pictDraw.ClearCells();
		}
		/// <summary>
		/// Frees the picture box's bitmaps and disposes both child controls. The control should not
		/// be drawn on or initialized after this.
		/// </summary>
		public void ClearControl()
		{
			pictDraw.FreeBitmaps();
			pictDraw.Dispose();
			hScroll.Dispose();
		}
		private void DrawingControl_Scroll(object sender, System.Windows.Forms.ScrollEventArgs e) {

		}

		private void Load_Drawing(object sender, System.EventArgs e) {

		}
	
		/// <summary>
		/// Slides the surface left in proportion to the bar. Maximum − LargeChange + 1 is the
		/// largest value the user can scroll to, and Width − surface width is the negative offset
		/// that brings the surface's right edge to the control's right edge. Example: a 365-wide
		/// control, a 1000-wide surface and the default Maximum 100 and LargeChange 10 give offset
		/// −635 and divisor 91. Value 0 then gives x 0, 91 gives −635, and 45 gives −314 after
		/// integer truncation.
		/// </summary>
		private void hScroll_ValueChanged(object sender, System.EventArgs e)
		{
			pictDraw.Location=new Point((this.Size.Width-pictDraw.Size.Width)*hScroll.Value/(hScroll.Maximum-hScroll.LargeChange+1),pictDraw.Top);
		}

		/// <summary>
		/// Every resize runs the parameterless Initialize, which resets coeff to 1 and the surface
		/// to the control width. Callers that use a scale must initialize again after a resize.
		/// </summary>
		private void DrawingControl_SizeChanged(object sender, System.EventArgs e) {
			Initialize();
		}

		private void pictDraw_Click(object sender, System.EventArgs e) {

		}

		/// <summary>
		/// A bar whose height is 0 is hidden and disabled. Otherwise it is enabled only while the
		/// surface is wider than the control.
		/// </summary>
		private void ResetScrollbar() 
		{
			if (hScroll.Height > 0)
			{
				if (pictDraw.Width <= this.Width)
				{
					hScroll.Enabled=false;
				}
				else
				{
					hScroll.Enabled=true;
				}
			}
			else
			{
				hScroll.Enabled=false;
				hScroll.Visible=false;
			}
		}
		
		/// <summary>
		/// Calls each cell's Render with a new Graphics created for this control rather than for
		/// the picture box. Nothing is invalidated first.
		/// </summary>
		public void InvalidateRegions()
		{
			foreach(var reg in pictDraw.GetCells())
			{
				reg.Render(this.CreateGraphics());
			}
		}

		/// <summary>
		/// Hands over to BackupBitmaps; ReloadSave below hands over to RestoreBitmaps.
		/// </summary>
		public void SaveState()
		{
			pictDraw.BackupBitmaps();
		}

		public void ReloadSave()
		{
			pictDraw.RestoreBitmaps();
		}
	
		/// <summary>
		/// Returns the smallest argument. The first item seeds the minimum, so at least one value
		/// must be passed. For example, MinValue(196, 175, 180, 185, 175) returns 175.
		/// </summary>
		private int MinValue(params int[] items)
		{
			int min=items[0];
			foreach (int i in items)
			{
				if (i<min)
				{
					min=i;
				}
			}
			return min;
		}

		/// <summary>
		/// TakeSnapshot and SetShowSnapshot(true) switch the picture box to a snapshot. Invalidate
		/// then marks it dirty and Refresh repaints at once. ResumeMyLayout switches the snapshot
		/// off and repaints the same way, so the two calls belong together.
		/// </summary>
		public void SuspendMyLayout()
		{
			pictDraw.TakeSnapshot();
			pictDraw.SetShowSnapshot(true);
			pictDraw.Invalidate();
			pictDraw.Refresh();
		}

		public void ResumeMyLayout()
		{
			pictDraw.SetShowSnapshot(false);
			pictDraw.Invalidate();
			pictDraw.Refresh();
		}

		/// <summary>
		/// Passes the flag unchanged to SetInteractive.
		/// </summary>
		public void RegionsVisible(bool visible)
		{
			pictDraw.SetInteractive(visible);
		}

		/// <summary>
		/// Disposes the designer container only when disposing from code, then lets the base class
		/// dispose the control and its children.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing && components!=null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout: it creates the scrollbar and picture box with fixed positions and sizes
		/// that the first Initialize call replaces, and wires the handlers. SizeChanged is attached
		/// after Size is set here, so this initial size does not trigger Initialize.
		/// </summary>
		private void InitializeComponent()
		{
			this.hScroll=new System.Windows.Forms.HScrollBar();
			this.pictDraw=new PictureGrid.MultiPictureBox();
			this.SuspendLayout();
			// 
			// hScroll
			// 
			this.hScroll.Location=new System.Drawing.Point(4, 168);
			this.hScroll.Name="hScroll";
			this.hScroll.Size=new System.Drawing.Size(307, 19);
			this.hScroll.TabIndex=1;
			this.hScroll.ValueChanged+=new System.EventHandler(this.hScroll_ValueChanged);
			// 
			// pictDraw
			// 
			this.pictDraw.BackColor=System.Drawing.SystemColors.ButtonHighlight;
			this.pictDraw.Location=new System.Drawing.Point(0, 0);
			this.pictDraw.Name="pictDraw";
			this.pictDraw.Size=new System.Drawing.Size(309, 167);
			this.pictDraw.TabIndex=2;
			this.pictDraw.Tag="-1";
			this.pictDraw.Click+=new System.EventHandler(this.pictDraw_Click);
			// 
			// DrawingControl
			// 
			this.AutoScaleDimensions=new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode=System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pictDraw);
			this.Controls.Add(this.hScroll);
			this.Name="DrawingControl";
			this.Size=new System.Drawing.Size(365, 221);
			this.Load+=new System.EventHandler(this.Load_Drawing);
			this.Scroll+=new System.Windows.Forms.ScrollEventHandler(this.DrawingControl_Scroll);
			this.SizeChanged+=new System.EventHandler(this.DrawingControl_SizeChanged);
			this.ResumeLayout(false);
		}
	}
}

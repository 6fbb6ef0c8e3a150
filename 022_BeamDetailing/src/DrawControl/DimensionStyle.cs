/*
 * Plain container for the settings read by the DrawingControl dimension methods: mark size and
 * label offset in pixels, the label font and brush, the line pen, and an IfExtLine flag. Its
 * setters store values unchecked, and DrawingControl.DefineDimeStyle fills them from the surface
 * height.
 */
using System.Drawing;
namespace DrawControl
{
	public class DimensionStyle
	{
		private bool ifExtLine;
		public bool IfExtLine
		{
			get
			{
				return ifExtLine;
			}
			set
			{
				ifExtLine=value;
			}
		}
		// Розмір в пікселях
		private int markH;
		public int 	MarkHeight
		{
			get
			{
				return markH;
			}
			set
			{
				markH=value;
			}
		}
		private int txtdist;
		public int TxtOffset
		{
			get
			{
				return txtdist;
			}
			set
			{
				txtdist=value;
			}				 
		}
		private Font txtFont;
		public Font TxtFont
		{
			get
			{
				return txtFont;
			}
			set
			{
				txtFont=value;
			}
		}
		private Pen dimPen;
		public Pen DimPen
		{
			get
			{
				return dimPen;
			}
			set
			{
				dimPen=value;
			}
		}
		private Brush txtBush;
		public Brush TxtBrush
		{
			get
			{
				return txtBush;
			}
			set
			{
				txtBush=value;
			}
		}
	}
}

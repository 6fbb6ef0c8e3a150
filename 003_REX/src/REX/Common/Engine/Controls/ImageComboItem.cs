namespace REX.Common.Engine.Controls
{
	#region APIs
	using System.Drawing;	
    #endregion

	/// <summary>
	/// Celda (item). Para insertar en el combo ImageCombo_.
	/// </summary>
	public class ImageComboItem
	{
		#region Variables
		
		/// <summary>
		/// Marca.
		/// </summary>
		private bool mb_Mark;
		
		/// <summary>
		/// Objeto que contiene anexado al item.
		/// </summary>
		private object mo_Tag;
		
		/// <summary>
		/// Texto.
		/// </summary>
		private string ms_Text;
		
		/// <summary>
		/// Color del texto.
		/// </summary>
		private Color moForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Transparent);
		
		/// <summary>
		/// Índice de la imagen.
		/// </summary>
		private int mi_ImageIndex = -1;
		
		#endregion

		#region Constructores

		/// <summary>
		/// Constructor.
		/// </summary>
		public ImageComboItem()
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="Text">Texto.</param>
		public ImageComboItem(string Text)
		{
			// The parameterless constructor leaves the text null, so ToString returns null for
			// such an item. This constructor and the others set the text explicitly.
			ms_Text = Text;
		}
		
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="ImageIndex">Índice de la imagen.</param>
		public ImageComboItem(int ImageIndex)
		{
			// An image-only item gets an empty string, so ToString never returns null for it.
			ms_Text = "";
			mi_ImageIndex = ImageIndex;
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="Text">Texto.</param>
		/// <param name="ImageIndex">Índice de la imagen.</param>
		public ImageComboItem(string Text, int ImageIndex)
		{
			ms_Text = Text;
			mi_ImageIndex = ImageIndex;
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="Text">Texto.</param>
		/// <param name="ImageIndex">Índice de la imagen.</param>
		/// <param name="Mark">Marca.</param>
		public ImageComboItem(string Text, int ImageIndex, bool Mark)
		{
			// The colour keeps its Transparent default unless ForeColor is passed or set, so the
			// combo has to treat Transparent as "no own colour".
			ms_Text = Text;
			mi_ImageIndex = ImageIndex;
			mb_Mark = Mark;
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="Text">Texto.</param>
		/// <param name="ImageIndex">Índice de la imagen.</param>
		/// <param name="Mark">Marca.</param>
		/// <param name="ForeColor">Color del texto.</param>
		public ImageComboItem(string Text, int ImageIndex, bool Mark, Color ForeColor)
		{
			// Every field not passed keeps its default: no mark, Transparent colour, image index
			// -1 and a null tag.
			ms_Text = Text;
			mi_ImageIndex = ImageIndex;
			mb_Mark = Mark;
			moForeColor = ForeColor;
		}

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Text">Texto.</param>
        /// <param name="ImageIndex">Índice de la imagen.</param>
        /// <param name="Mark">Marca.</param>
        /// <param name="ForeColor">Color del texto.</param>
        /// <param name="Tag">Objeto anexado.</param>
        public ImageComboItem(string Text, int ImageIndex, bool Mark, Color ForeColor, object Tag)
        {
            ms_Text = Text;
            mi_ImageIndex = ImageIndex;
            mb_Mark = Mark;
            moForeColor = ForeColor;
            // The tag is stored by reference and the item never reads it.
            mo_Tag = Tag;
        }
		#endregion
		
		#region Propiedades

		/// <summary>
		/// Color del texto.
		/// </summary>
		public Color ForeColor
		{
			get { return moForeColor; }
			set { moForeColor = value; }
		}
		
		/// <summary>
		/// Índice de la imagen. El valor -1 indica que no hay imagen.
		/// </summary>
		public int ImageIndex
		{
			// The setter does not check the range. Any value other than a valid index into the
			// combo's image list, including -1, has to be handled by whoever draws the item.
			get { return mi_ImageIndex; }
			set { mi_ImageIndex = value;  }
		}
		
		/// <summary>
		/// Marca.
		/// </summary>
		public bool Mark
		{
			get { return mb_Mark; }
			set { mb_Mark = value; }
		}
		
		/// <summary>
		/// Objeto anexado.
		/// </summary>
		public object Tag
		{
			get { return mo_Tag; }
			set { mo_Tag = value; }
		}
		
		/// <summary>
		/// Texto.
		/// </summary>
		public string Text
		{
			get { return ms_Text; }
			set { ms_Text = value; }
		}
		#endregion
		
		#region Métodos
		/// <summary>
		/// Devuelve el texto.
		/// </summary>
		/// <returns>Va el texto.</returns>
		public override string ToString()
		{
			// Returns the text field as it is, so it can be null when the item was built without
			// text.
			return ms_Text;
		}
		#endregion
	}
}

using System.Windows.Forms;
using System.Drawing;

namespace REX.Common.Engine.Controls
{
    #region class ImageComboItem
    /// <summary>
    /// The item of image combo box
    /// </summary>
    public class ImageComboItem
    {
        /// <summary>
        /// Defaults: unmarked, no tag, Transparent fore color, image index -1. Constructors that
        /// take no image index keep -1.
        /// </summary>
        private bool mark = false;
        private object tag;
        private string text;
        private Color foreColor = Color.FromKnownColor(KnownColor.Transparent);
        private int imageIndex = -1;

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem(string Text)
        {
            this.text = Text;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem(int ImageIndex)
        {
            // Text-less items get "" rather than null. Only the parameterless constructor leaves
            // text null.
            this.text = "";
            this.imageIndex = ImageIndex;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem(string Text, int ImageIndex)
        {
            this.text = Text;
            this.imageIndex = ImageIndex;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem(string Text, int ImageIndex, bool Mark)
        {
            this.text = Text;
            this.imageIndex = ImageIndex;
            this.mark = Mark;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem(string Text, int ImageIndex, bool Mark, Color ForeColor)
        {
            this.text = Text;
            this.imageIndex = ImageIndex;
            this.mark = Mark;
            this.foreColor = ForeColor;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboItem"/> class.
        /// </summary>
        public ImageComboItem(string Text, int ImageIndex, bool Mark, Color ForeColor, object Tag)
        {
            this.text = Text;
            this.imageIndex = ImageIndex;
            this.mark = Mark;
            this.foreColor = ForeColor;
            this.tag = Tag;
        }

        #region public properties

        /// <summary>
        /// Gets or sets the color of the fore.
        /// </summary>
        /// <value>The color of the fore.</value>
        public Color ForeColor
        {
            get { return this.foreColor; }
            set { this.foreColor = value; }
        }

        /// <summary>
        /// Gets or sets the index of the image.
        /// </summary>
        /// <value>The index of the image.</value>
        public int ImageIndex
        {
            get { return this.imageIndex; }
            set { this.imageIndex = value; }
        }

        /// <summary>
        /// Gets or sets the mark.
        /// </summary>
        /// <value>The mark.</value>
        public bool Mark
        {
            get { return this.mark; }
            set { this.mark = value; }
        }

        /// <summary>
        /// Gets or sets the tag.
        /// </summary>
        /// <value>The tag.</value>
        public object Tag
        {
            get { return this.tag; }
            set { this.tag = value; }
        }

        /// <summary>
        /// Gets or sets the text.
        /// </summary>
        /// <value>The text.</value>
        public string Text
        {
            get { return this.text; }
            set { this.text = value; }
        }
        #endregion

        #region overrided methods

        /// <summary>
        /// Converts to string.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // ComboBox shows an item by its ToString when no DisplayMember is set. The result is
            // null for an item built with no arguments.
            return this.text;
        }
        #endregion
    }
    #endregion
}

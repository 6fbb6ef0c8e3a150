/*
 * State of BImagesPanel: the image list with its read-only view, a parallel list of tooltip texts,
 * thumbnail size, margin and colours, and the computed strip bounds. The selection is the
 * inherited Image, and the selected index is found by searching the list for it. Assigning an
 * image that is not yet listed adds it first.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public partial class BImagesPanel
    {
        #region Image

        public override Image Image
        {
            get
            {
                return base.Image;
            }
            set
            {
                // Trace on an empty panel: setting Image to img calls Add(img). Because the list
                // was empty, Add assigns Image = Images[0]. That nested call finds img already
                // listed and sets base.Image, and the outer set then assigns the same reference
                // again, which changes nothing. Null is stored without touching the list.
                if (value != null && !Images.Contains(value))
                    Add(value);
                base.Image = value;
            }
        }

        #endregion

        #region ImagePaddingTop

        /// <summary>
        /// Top offset for the whole layout. PresetBoundsAndPadding places the thumbnail strip below
        /// it and rebuilds ImagePadding.Top from it.
        /// </summary>
        private int _ImagePaddingTop;

        [DefaultValue(0)]
        public virtual int ImagePaddingTop { get { return _ImagePaddingTop; } set { _ImagePaddingTop = value; } }

        #endregion

        #region ImagesCore

        private List<Image> _ImagesCore;

        /// <summary>
        /// Created on first use. ToolTipTexts must stay index-aligned with this list.
        /// </summary>
        protected virtual List<Image> ImagesCore { get { if (_ImagesCore == null) _ImagesCore = new List<Image>(); return _ImagesCore; } }

        #endregion

        #region Images

        private ReadOnlyCollection<Image> _Images;

        /// <summary>
        /// The wrapper is created once over ImagesCore, so it shows later changes to the list
        /// without being recreated.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual ReadOnlyCollection<Image> Images { get { if (_Images == null) _Images = ImagesCore.AsReadOnly(); return _Images; } }

        #endregion

        #region SelectedIndex

        /// <summary>
        /// The index is searched from the current Image on each read; setting it selects through
        /// the Image setter.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual int SelectedIndex { get { return GetSelectedIndexCore(); } set { SetSelectedIndexCore(value); } }

        #endregion

        #region ThumbnailSize

        private Size _ThumbnailSize = new Size(96, 96);

        [DefaultValue(typeof(Size), "96, 96")]
        public virtual Size ThumbnailSize { get { return _ThumbnailSize; } set { _ThumbnailSize = value; } }

        #endregion

        #region ThumbnailBoundsCore

        /// <summary>
        /// Written by PresetBoundsAndPadding. It is empty when there are fewer than two images, and
        /// then GetIndex finds no thumbnail.
        /// </summary>
        private Rectangle _ThumbnailBoundsCore;

        protected virtual Rectangle ThumbnailBoundsCore { get { return _ThumbnailBoundsCore; } set { _ThumbnailBoundsCore = value; } }

        #endregion

        #region ThumbnailBounds

        [Browsable(false)]
        public virtual Rectangle ThumbnailBounds { get { return _ThumbnailBoundsCore; } }

        #endregion

        #region ThumbnailMargin

        /// <summary>
        /// Space around each thumbnail. A cell is ThumbnailSize plus the horizontal and vertical
        /// margin, which is 104x104 with the defaults.
        /// </summary>
        private Padding _ThumbnailMargin = new Padding(4);

        [DefaultValue(typeof(Padding), "4, 4, 4, 4")]
        public virtual Padding ThumbnailMargin { get { return _ThumbnailMargin; } set { _ThumbnailMargin = value; } }

        #endregion

        #region ThumbnailBackgroundColor

        private Color _ThumbnailBackgroundColor = Color.Transparent;

        [DefaultValue(typeof(Color), "Transparent")]
        public virtual Color ThumbnailBackgroundColor { get { return _ThumbnailBackgroundColor; } set { _ThumbnailBackgroundColor = value; } }

        #endregion

        #region SelectedThumbnailBackgroundColor

        private Color _SelectedThumbnailBackgroundColor = Color.Transparent;

        [DefaultValue(typeof(Color), "Transparent")]
        public virtual Color SelectedThumbnailBackgroundColor { get { return _SelectedThumbnailBackgroundColor; } set { _SelectedThumbnailBackgroundColor = value; } }

        #endregion

        #region ThumbnailBorderColor

        private Color _ThumbnailBorderColor = Color.Transparent;

        [DefaultValue(typeof(Color), "Transparent")]
        public virtual Color ThumbnailBorderColor { get { return _ThumbnailBorderColor; } set { _ThumbnailBorderColor = value; } }

        #endregion

        #region SelectedThumbnailBorderColor

        private Color _SelectedThumbnailBorderColor = Color.Black;

        [DefaultValue(typeof(Color), "Black")]
        public virtual Color SelectedThumbnailBorderColor { get { return _SelectedThumbnailBorderColor; } set { _SelectedThumbnailBorderColor = value; } }

        #endregion

        #region ToolTipCore

        private ToolTip _ToolTipCore;

        protected virtual ToolTip ToolTipCore
        {
            get
            {
                // Borrows the ToolTip of the containing BExtensionForm. Until the control sits in
                // such a form this stays null, and the lookup is retried on each read.
                if (_ToolTipCore == null)
                {
                    BExtensionForm form = FindForm() as BExtensionForm;
                    if (form != null)
                        _ToolTipCore = form.ToolTip;
                }
                return _ToolTipCore;
            }
        }

        #endregion

        #region ToolTipTexts

        private List<string> _ToolTipTexts;

        protected virtual List<string> ToolTipTexts { get { if (_ToolTipTexts == null) _ToolTipTexts = new List<string>(); return _ToolTipTexts; } }

        #endregion
    }
}

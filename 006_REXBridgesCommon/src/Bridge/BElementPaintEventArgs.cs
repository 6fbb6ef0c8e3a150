using System;
using System.Drawing;
using REX.Common;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Holds additional information to the event <see cref="REX.Bridges.Common.Bridge.BElement.Paint"/>
    /// </summary>
    public class BElementPaintEventArgs : EventArgs
    {
        /// <summary>
        /// The corners are kept in UI coordinates, not model coordinates.
        /// </summary>
        private readonly BXyz m_bottomRight;
        /// <summary>
        /// Anti-aliased drawing ignores alpha, so callers should supply colors with A equal to 255.
        /// </summary>
        private readonly Color m_color;
        private readonly Size m_size;
        private readonly BXyz m_topLeft;

        /// <summary>
        /// Constructs the argument from the given values.
        /// </summary>
        /// <param name="size"></param>
        /// <param name="topLeft"></param>
        /// <param name="bottomRight"></param>
        /// <param name="color"></param>
        public BElementPaintEventArgs(Size size, BXyz topLeft, BXyz bottomRight, Color color)
        {
            m_bottomRight = bottomRight;
            m_color = color;
            m_size = size;
            m_topLeft = topLeft;
        }

        /// <summary>
        /// Gets the position of the bottom right corner, get UI-coordinates.
        /// </summary>
        public BXyz BottomRight
        {
            get
            {
                return m_bottomRight;
            }
        }

        /// <summary>
        /// Gets the curren color to use for drawing.
        /// </summary>
        /// <remarks>Be aware that drawing anti-aliased does not support alpha-channels, e.g. color.A has to be 255.</remarks>
        public Color Color
        {
            get
            {
                return m_color;
            }
        }

        /// <summary>
        /// Gets the size (width, height) of the drawing area.
        /// </summary>
        public Size Size
        {
            get
            {
                return m_size;
            }
        }

        /// <summary>
        /// Gets the coordinates of the top left corner, in UI points.
        /// </summary>
        public BXyz TopLeft
        {
            get
            {
                return m_topLeft;
            }
        }
    }
}

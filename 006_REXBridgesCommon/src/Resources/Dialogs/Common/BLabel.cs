using System.Windows.Forms;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// Label subclass that adds no behaviour of its own.
    /// </summary>
    public class BLabel
        : Label
    {
        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BLabel"/> class.
        /// </summary>
        public BLabel()
            : base()
        {
            // Intentionally left blank.
        }

        #endregion
    }
}

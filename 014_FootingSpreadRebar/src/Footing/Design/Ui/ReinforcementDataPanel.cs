using System;
using System.Windows.Forms;

using REX.Common;

namespace Footing.Design.Ui
{
    /// <summary>
    /// Input page for one part of the footing reinforcement (bottom bars, top bars, dowels or the
    /// bar database): it shows the part's data object, taken from the extension each time the page
    /// loads, and edits it in place. The geometry page calls OnColumnChanged/OnFootingChanged when
    /// the column or footing shape changes, so the page shows the data as it is then.
    /// </summary>
    internal class ReinforcementDataPanel : REXExtensionControl
    {
        private readonly Func<object> dataSource;
        private PropertyGrid grid;

        public ReinforcementDataPanel(REXExtension Ext, Func<object> source)
            : base(Ext)
        {
            dataSource = source;
            grid = new PropertyGrid();
            grid.Dock = DockStyle.Fill;
            grid.ToolbarVisible = false;
            Controls.Add(grid);
        }

        /// <summary>
        /// Shows the data object of this page.
        /// </summary>
        public void LoadFromModel()
        {
            grid.SelectedObject = dataSource();
        }

        public void OnColumnChanged()
        {
            LoadFromModel();
        }

        public void OnFootingChanged()
        {
            LoadFromModel();
        }
    }
}

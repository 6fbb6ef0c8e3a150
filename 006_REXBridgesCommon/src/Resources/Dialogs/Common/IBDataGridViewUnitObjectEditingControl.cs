namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    using System.Windows.Forms;

    /// <summary>
    /// The editing control a unit cell of the bridge grids puts over itself (an edit box or a combo box).
    /// </summary>
    public interface IBDataGridViewUnitObjectEditingControl : IDataGridViewEditingControl
    {
    }
}

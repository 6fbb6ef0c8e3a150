using Strings = REX.Bridges.Common.Resources.Strings;
using System;
using System.Windows.Forms;
using REX.Bridges.Common.Resources;
using REX.Common;

namespace REX.Bridges.Common.Utilities
{
    /// <summary>
    /// Class for specified MessageBox.
    /// </summary>
    public abstract class BMessage
    {
        /// <summary>
        /// Gets the window that owns the modal.
        /// </summary>
        /// <returns></returns>
        protected static IWin32Window GetOwnerCore()
        {
            // The REX main window is the owner so the prompt stays modal above the add-in window
            // rather than behind it.
            IWin32Window owner = REXLibrary.GetMainWindowForParent();
            return owner;
        }
        /// <summary>
        /// Shows the are you sure you want to exit.
        /// </summary>
        /// <returns></returns>
        public static Boolean ShowAreYouSureYouWantToExit()
        {
            // Only OK counts as confirmation; Cancel or closing the box returns false.
            var result = MessageBox.Show(GetOwnerCore(), Strings.BMessage.AreYouSureYouWantToExit, null, MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
            return result == DialogResult.OK;
        }
        /// <summary>
        /// Shows the road has changed do you want to adjust the bridge proportionally.
        /// </summary>
        /// <returns></returns>
        public static Boolean RoadHasChangedDoYouWantToAdjustBridgeProportionally()
        {
            // Only Yes returns true; No keeps the bridge as it is.
            var result = MessageBox.Show(GetOwnerCore(), Strings.BMessage.RoadHasChangedDoYouWantToAdjustBridgeProportionally, null, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            return result == DialogResult.Yes;
        }
    }
}

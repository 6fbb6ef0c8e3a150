using System.Windows.Forms;

using REX.Bridges.Common.Resources.Dialogs.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// 基于文本面板后台代码模式的用户控件。
    /// </summary>
    public abstract class BTextUserControl : BUserControl
    {
        #region --- cls/Constructor ---

        /// <summary>
        /// 基于文本面板后台代码模式的用户控件。
        /// </summary>
        protected BTextUserControl()
            : base()
        {
        }

        #endregion
    }
}

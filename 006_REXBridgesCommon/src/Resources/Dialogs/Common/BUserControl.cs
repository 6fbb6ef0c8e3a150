/*
 * A base user control for the dialogs that carries a BExtension reference and exposes the REX
 * application, context and extension objects through it. The extension is either passed to the
 * constructor or found lazily with BExtensionControl on the first read of Extension, and assigning
 * a different value calls the OnExtensionChanged hook. Default margin, padding and sizes are read
 * once from BDefaultValue into static fields. BeginUpdate and EndUpdate keep a nesting counter so
 * that only the outermost pair calls BUser32, and each BeginUpdate made with a created handle
 * needs one matching EndUpdate.
 */
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using REX.Common;
using REX.Bridges.Common.Native;

using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Dialogs.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// 基于用户控件的后台代码模式的用户控件。
    /// </summary>
    public class BUserControl :
        UserControl,
        IBExtensionChildObject,
        IBExtensionObject,
        IBExtensionControl
    {
        #region --- cls/Constructor ---

        /// <summary>
        /// 基于用户控件的后台代码模式的用户控件。
        /// </summary>
        public BUserControl()
            : base()
        {
        }

        /// <summary>
        /// 基于用户控件的后台代码模式的用户控件。
        /// </summary>
        /// <param name="extension">对应的程序集。</param>
        public BUserControl(BExtension extension)
            : this()
        {
            #region --- Initialize ---

            // Assigned to the field directly, so OnExtensionChanged is not called for the
            // constructor value.
            this._Extension = extension;

            #endregion
        }

        #endregion

        #region --- fld/Private ---

        private BExtension _Extension = null;
        /// <summary>
        /// Nesting depth of BeginUpdate calls made while a handle existed; read and written through
        /// UpdateCountCore.
        /// </summary>
        private int _UpdateCount = 0;

        #endregion

        #region --- fld/Static ---

        /// <summary>
        /// Read once when the type is initialized and returned by the Default* overrides below.
        /// </summary>
        private static readonly Padding _DefaultMargin = BDefaultValue.Forms.BUserControl.BMargin;
        private static readonly Size _DefaultMaximumSize = BDefaultValue.Forms.BUserControl.BMaximumSize;
        private static readonly Size _DefaultMinimumSize = BDefaultValue.Forms.BUserControl.BMinimumSize;
        private static readonly Padding _DefaultPadding = BDefaultValue.Forms.BUserControl.BPadding;
        private static readonly Size _DefaultSize = BDefaultValue.Forms.BUserControl.BSize;

        #endregion

        #region --- met/Methodus ---
        
        /// <summary>
        /// 挂起绘制和布局逻辑。
        /// </summary>
        public virtual void BeginUpdate()
        {
            #region --- Body ---

            // Before the handle exists the call does nothing and is not counted, so a matching
            // EndUpdate then returns false.
            if (this.IsHandleCreated)
            {
                // Only the outermost call reaches BUser32.BeginUpdate; nested calls just raise the
                // counter.
                if (this.UpdateCountCore == 0)
                {
                    BUser32.BeginUpdate(this);
                }

                this.UpdateCountCore++;
            }

            #endregion
        }

        /// <summary>
        /// 恢复绘制和布局的正常控件逻辑。（可选刷新）
        /// </summary>
        /// <param name="refresh">true 表示刷新，否则为 false。</param>
        public virtual bool EndUpdate(bool refresh)
        {
            #region --- Body ---

            // An EndUpdate with no pending BeginUpdate returns false and leaves the counter at
            // zero.
            if (this.UpdateCountCore <= 0)
            {
                return false;
            }

            this.UpdateCountCore--;

            // Only the closing call of the outermost pair reaches BUser32.EndUpdate and the
            // optional Refresh. Example: Begin, Begin, End(true) leaves the counter at 1 with no
            // call; the next End(true) drops it to 0, calls EndUpdate and refreshes.
            if (this.UpdateCountCore == 0)
            {
                BUser32.EndUpdate(this);

                if (refresh)
                {
                    this.Refresh();
                }
            }

            return true;

            #endregion
        }

        /// <summary>
        /// 恢复绘制和布局的正常控件逻辑。
        /// </summary>
        public virtual bool EndUpdate()
        {
            #region --- Body ---

            // Refresh defaults to true.
            return this.EndUpdate(true);

            #endregion
        }

        /// <summary>
        /// 引发 <see cref="Extension"/> 属性更改事件。
        /// </summary>
        protected virtual void OnExtensionChanged()
        {
            #region --- Body ---

            #endregion
        }

        #endregion

        #region --- pro/Protected ---

        /// <summary>
        /// 获取默认边距。
        /// </summary>
        protected override Padding DefaultMargin
        {
            get
            {
                return BUserControl._DefaultMargin;
            }
        }

        /// <summary>
        /// 获取默认的最大大小。
        /// </summary>
        protected override Size DefaultMaximumSize
        {
            get
            {
                return BUserControl._DefaultMaximumSize;
            }
        }

        /// <summary>
        /// 获取默认的最小大小。
        /// </summary>
        protected override Size DefaultMinimumSize
        {
            get
            {
                return BUserControl._DefaultMinimumSize;
            }
        }

        /// <summary>
        /// 获取默认内间距。
        /// </summary>
        protected override Padding DefaultPadding
        {
            get
            {
                return BUserControl._DefaultPadding;
            }
        }

        /// <summary>
        /// 获取默认大小。
        /// </summary>
        protected override Size DefaultSize
        {
            get
            {
                return BUserControl._DefaultSize;
            }
        }

        /// <summary>
        /// 获取用于与更新相关的消息的数量控制的呼叫。
        /// </summary>
        protected virtual int UpdateCountCore
        {
            get
            {
                return this._UpdateCount;
            }
            set
            {
                this._UpdateCount = value;
            }
        }

        #endregion

        #region --- pro/Public ---

        /// <summary>
        /// 获取或者设置对应的程序集。
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual BExtension Extension
        {
            get
            {
                #region --- Body ---

                // When no extension was given, it is looked up from the control tree on first
                // read; if the lookup yields null, it is repeated on every read. The assignment
                // goes through the setter, so a found value also triggers OnExtensionChanged.
                if (this._Extension == null)
                {
                    this.Extension = BExtensionControl.FindExtension(this);
                }

                return this._Extension;

                #endregion
            }
            set
            {
                #region --- Body ---

                // Assigning the same reference does nothing; only a change calls the hook.
                if (this._Extension != value)
                {
                    this._Extension = value;

                    this.OnExtensionChanged();
                }

                #endregion
            }
        }
        
        #region Extension

        /// <summary>
        /// 获取对应程序集的父对象。
        /// </summary>
        [Browsable(false)]
        public virtual IBExtensionObject ExtensionParentObject
        {
            get
            {
                #region --- Body ---

                // Not cached; the lookup runs each time the property is read.
                return BExtensionControl.FindExtensionParentObject(this);

                #endregion
            }
        }

        #endregion

        #region REX API

        /// <summary>
        /// 获取内部内容的易用对象。
        /// </summary>
        [Browsable(false)]
        public virtual REXApplication ThisApplication
        {
            get
            {
                #region --- Body ---

                // Goes through Extension, so the first read may trigger the lazy lookup.
                return this.Extension.ThisApplication;

                #endregion
            }
        }

        /// <summary>
        /// 获取系统内部的全局运行环境。
        /// </summary>
        [Browsable(false)]
        public virtual Autodesk.REX.Common.REXContext ThisContext
        {
            get
            {
                #region --- Body ---

                return this.Extension.ThisContext;

                #endregion
            }
        }

        /// <summary>
        /// 获取应用程序对象。
        /// </summary>
        [Browsable(false)]
        public virtual REXExtension ThisExtension
        {
            get
            {
                #region --- Body ---

                // Returns the same object as Extension, exposed as REXExtension.
                return this.Extension;

                #endregion
            }
        }

        #endregion

        #region Override

        /// <summary>
        /// 获取或者设置与控件关联的文本。
        /// </summary>
        [Browsable(true)]
        [DefaultValue(null)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
        {
            get
            {
                // Passes straight through to base; only the attributes differ, which make Text
                // visible in the property browser and in editor completion.
                return base.Text;
            }
            set
            {
                base.Text = value;
            }
        }

        #endregion

        #endregion
    }
}

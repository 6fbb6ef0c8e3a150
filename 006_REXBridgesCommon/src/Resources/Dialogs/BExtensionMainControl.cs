using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXToolbox;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Native;
using REX.Common;

namespace REX.Bridges.Common.Resources.Dialogs
{
    /// <summary>Provides a base class for the bridges main extension control (in the modules' frame: its menu, page toolbox and splits).</summary>
    public class BExtensionMainControl : REXModuleMainControl, IBExtensionChildObject, IBExtensionObject, IBExtensionControl
    {
        #region Поля

        /// <summary>Contains the value of the property <see cref="UpdateCountCore"/>.</summary>
        private int FUpdateCount;

        #endregion

        #region Конструктор и деструктор

        /// <summary>Initializes a new instance of the class <see cref="BExtensionMainControl"/>
        /// with the property <see cref="Extension"/> assigned to a <c>null</c> reference.</summary>
        public BExtensionMainControl()
            : base(PageCount)
        {
        }

        /// <summary>The pages of the bridge tools' layout (BExtensionControlsBridge's items).</summary>
        private const int PageCount = 9;

        /// <summary>Initializes a new instance of the class <see cref="BExtensionMainControl"/> with the property
        /// <see cref="REXExtensionMainControl.ExtensionObject"/> assigned to the parameter <paramref name="extension"/>.</summary>
        /// <param name="extension">The extension to assign to the property <see cref="Extension"/>.</param>
        public BExtensionMainControl(BExtension extension)
            : base(extension, PageCount) { }

        #endregion

        #region Методы статические

        /// <summary>Forms a sequence of layout items from the toolbox lalyout items
        /// of the specified extension main control.</summary>
        /// <param name="extensionMainControl">The extension main control from
        /// which the layout items should be retrieved.</param>
        /// <returns>
        /// Returns an <see cref="IEnumerable{REXLayoutItem}"/> with the layout items
        /// retrieved from the toolbox of the extensions main control.
        /// </returns>
        public static IEnumerable<REXLayoutItem> FindLayoutItems(REXExtensionMainControl extensionMainControl)
        {
            // The lookup searches the whole child tree by control name, so only the first control
            // named "Toolbox" is used, and it is skipped unless it is a HostToolbox.
            HostToolbox toolbox = null;
            Control[] controls;
            controls = extensionMainControl.Controls.Find("Toolbox", true);
            // An empty match array leaves the toolbox null, and the sequence is then empty rather
            // than an error.
            if (controls.Length > 0) toolbox = controls[0] as HostToolbox;
            if (toolbox != null)
                foreach (Toolbox.Item toolboxItem in toolbox.Items)
                {
                    // Items whose Tag is not a layout item are skipped, so the result can hold
                    // fewer entries than the toolbox.
                    REXLayoutItem layoutItem = toolboxItem.Tag as REXLayoutItem;
                    if (layoutItem != null) yield return layoutItem;
                }
        }

        #endregion

        #region Методы и события (обычные)

        #region Методы

        #region Методы (обычные)

        /// <summary>Locks the process of updating the control's content
        /// by blocking its redraw when the property values are changing.</summary>
        public virtual void BeginUpdate()
        {
            // Without a window handle the call is ignored and the count is left unchanged, so a
            // later EndUpdate returns false instead of unblocking a redraw that was never blocked.
            if (IsHandleCreated)
            {
                // Redraw is blocked only on the first of nested calls; later calls just raise the
                // count. For example, two BeginUpdate calls need two EndUpdate calls before
                // drawing resumes.
                if (UpdateCountCore == 0) BUser32.BeginUpdate(this);
                UpdateCountCore += 1;
            }
        }

        /// <summary>Unlocks the process of updating the control's contents by unblocking its redraw when
        /// all the links (calls) to <see cref="BeginUpdate"/> were marked as performed (that is, after the
        /// last <see cref="EndUpdate()"/> for each <see cref="BeginUpdate"/> performed at the moment).
        /// The control's content must be explicitly updated by <see cref="Control.Invalidate()">Control.Invalidate</see>
        /// or <see cref="Control.Refresh">Control.Refresh</see> only after the last call to <see cref="BeginUpdate"/>
        /// and before the following to <see cref="EndUpdate()"/>, or it won't be changed even after all calls to
        /// <see cref="EndUpdate()"/> are performed (with no explicit call to <see cref="Control.Refresh"/>).</summary>
        /// <returns><c>true</c> if the value of the property <see cref="UpdateCountCore"/> was decreased,
        /// -or- <c>false</c> if it was already 0.</returns>
        public virtual bool EndUpdate()
        {
            // The parameterless overload always refreshes when the last pending call is closed.
            return EndUpdate(true);
        }

        /// <summary>Unlocks the process of updating the control's contents by unblocking its redraw when
        /// all the links (calls) to <see cref="BeginUpdate"/> were marked as performed (that is, after the
        /// last <see cref="EndUpdate(bool)"/> for each <see cref="BeginUpdate"/> performed at the moment).
        /// The control's content must be explicitly updated by <see cref="Control.Invalidate()">Control.Invalidate</see>
        /// or <see cref="Control.Refresh">Control.Refresh</see> only after the last call to <see cref="BeginUpdate"/>
        /// and before the following to <see cref="EndUpdate(bool)"/>, or it won't be changed even after all calls to
        /// <see cref="EndUpdate(bool)"/> are performed (with no explicit call to <see cref="Control.Refresh"/>).</summary>
        /// <param name="refresh">When <c>true</c> the control's contents will be refreshed automatically whenever
        /// the property value of <see cref="UpdateCountCore"/> reaches its minimal boundary (is assigned to 0);
        /// otherwise (when <c>false</c>) - the content won't be updated.</param>
        /// <returns><c>true</c> if the value of the property <see cref="UpdateCountCore"/> was decreased,
        /// -or- <c>false</c> if it was already 0.</returns>
        public virtual bool EndUpdate(bool refresh)
        {
            // An unmatched EndUpdate never drives the count below zero; it reports false and
            // changes nothing.
            if (UpdateCountCore <= 0) return false;
            UpdateCountCore -= 1;
            if (UpdateCountCore == 0)
            {
                // Redraw is unblocked only when the count returns to zero, so inner EndUpdate
                // calls keep the control frozen.
                BUser32.EndUpdate(this);
                // With refresh false, changes made while blocked stay undrawn until the control is
                // invalidated or refreshed.
                if (refresh) this.Refresh();
            }
            return true;
        }

        #endregion

        #endregion

        #region Свойства

        #region Свойства (обычные)

        /// <summary>Gets or sets the IBExtensionControl.</summary>
        public virtual BExtension Extension
        {
            get {
                // An assigned extension wins; otherwise it is looked up, and an assigned object
                // that is not a BExtension yields null instead of falling back to the lookup.
                if (ThisExtension != null) return ThisExtension as BExtension;
                else return BExtensionControl.FindExtension(this);
            }
            // Assigning null makes the getter fall back to the lookup again.
            set { ThisExtension = value; }
        }

        /// <summary>Gets the parent calculation object of the current extension control. Has effect only
        /// in a case when the current extension control is opened as a dockable window form.</summary>
        public virtual IBExtensionObject ExtensionParentObject
        {
            // Computed on every read and never stored, so the result follows the control's current
            // placement.
            get { return BExtensionControl.FindExtensionParentObject(this); }
        }

        /// <summary>Gets or sets the number of pending calls to <see cref="BeginUpdate"/>.
        /// Value of the property is 0 when the methods <see cref="BeginUpdate"/> and
        /// <see cref="EndUpdate()"/> are performed the same number of times; if the value is
        /// greater than 0 then update of the control contents is blocked.</summary>
        protected virtual int UpdateCountCore
        {
            // Overrides must keep the count non-negative, because BeginUpdate and EndUpdate both
            // decide when to block or unblock redraw by comparing it with zero.
            get { return FUpdateCount; }
            set { FUpdateCount = value; }
        }

        #endregion

        #endregion

        #endregion
    }
}

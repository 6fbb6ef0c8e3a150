/*
 * TabControl that plugs into the REX extension host. It finds its BExtension lazily from the
 * control tree and exposes the host application and context through it. It nests redraw suspension
 * with a counter, and only the outermost BeginUpdate/EndUpdate pair is handed to BUser32. Layout
 * defaults come from BDefaultValue and are read once per type.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Native;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BTabControl : TabControl, IBExtensionChildObject, IBExtensionControl
    {
        #region Private Members

        private static readonly Padding defaultMargin = BDefaultValue.Forms.BTabControl.BMargin;
        private static readonly Size defaultMaximumSize = BDefaultValue.Forms.BTabControl.BMaximumSize;
        private static readonly Size defaultMinimumSize = BDefaultValue.Forms.BTabControl.BMinimumSize;
        private static readonly Padding defaultPadding = BDefaultValue.Forms.BTabControl.BPadding;
        private static readonly Size defaultSize = BDefaultValue.Forms.BTabControl.BSize;

        /// <summary>
        /// Null until it is supplied through the setter or found by the getter's lookup.
        /// </summary>
        private BExtension thisExtension;
        private Int32 updateCount;

        #endregion

        #region Constructor

        public BTabControl()
        {
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Counting starts only after the handle exists; with no handle the call is ignored, and a
        /// matching EndUpdate will return false.
        /// </summary>
        public virtual void BeginUpdate()
        {
            if (this.IsHandleCreated)
            {
                if (this.UpdateCountCore == 0)
                    BUser32.BeginUpdate(this);
                this.UpdateCountCore++;
            }
        }

        /// <summary>
        /// A call with no open update returns false and leaves the count at 0. Example: after
        /// BeginUpdate twice, the first EndUpdate(false) returns true with count 1; the second
        /// reaches count 0, calls BUser32.EndUpdate and skips Refresh.
        /// </summary>
        public virtual Boolean EndUpdate(Boolean refresh)
        {
            if (this.UpdateCountCore <= 0)
                return false;

            --this.UpdateCountCore;
            if (this.UpdateCountCore == 0)
            {
                BUser32.EndUpdate(this);
                if (refresh)
                    this.Refresh();
            }

            return true;
        }

        public virtual Boolean EndUpdate()
        {
            return this.EndUpdate(true);
        }


        #endregion

        #region Event Handler

        /// <summary>
        /// Invoked by the Extension setter only when the stored reference changes.
        /// </summary>
        protected virtual void OnExtensionChanged()
        {
        }

        #endregion Event Handler

        #region Protected Properties

        #region Static

        protected override Padding DefaultMargin
        {
            get { return defaultMargin; }
        }

        protected override Size DefaultMaximumSize
        {
            get { return defaultMaximumSize; }
        }

        protected override Size DefaultMinimumSize
        {
            get { return defaultMinimumSize; }
        }

        protected override Padding DefaultPadding
        {
            get { return defaultPadding; }
        }

        protected override Size DefaultSize
        {
            get { return defaultSize; }
        }

        #endregion

        protected virtual Int32 UpdateCountCore
        {
            get { return this.updateCount; }
            set { this.updateCount = value; }
        }

        #endregion Protected Properties

        #region Public Properties

        /// <summary>
        /// Unlike the panel versions, this carries no Browsable or DesignerSerializationVisibility
        /// attributes, so the designer treats it as an ordinary public property.
        /// </summary>
        public virtual BExtension Extension
        {
            get
            {
                // Lazy lookup: a null result is retried on each read, and a non-null one goes
                // through the setter and fires OnExtensionChanged.
                if (this.thisExtension == null)
                    this.Extension = BExtensionControl.FindExtension(this);
                return this.thisExtension;
            }
            set
            {
                if (this.thisExtension == value)
                    return;

                this.thisExtension = value;
                this.OnExtensionChanged();
            }
        }

        public virtual IBExtensionObject ExtensionParentObject
        {
            get { return BExtensionControl.FindExtensionParentObject(this); }
        }
        
        #endregion Public Properties

        #region Host Abstraction
        
        /// <summary>
        /// Reads through Extension, so it requires the lookup to find an extension.
        /// </summary>
        public virtual REX.Common.REXApplication ThisApplication
        {
            get { return this.Extension.ThisApplication; }
        }

        public virtual Autodesk.REX.Common.REXContext ThisContext
        {
            get { return this.Extension.ThisContext; }
        }

        public virtual REX.Common.REXExtension ThisExtension
        {
            get { return this.Extension; }
        }


        #endregion Host Abstraction
    }
}

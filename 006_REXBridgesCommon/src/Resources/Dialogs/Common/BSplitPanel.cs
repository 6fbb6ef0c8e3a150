/*
 * SplitContainer that joins the REX extension host the same way as BPanel: lazy extension lookup,
 * nested BeginUpdate/EndUpdate through BUser32, and host accessors routed through Extension. It
 * also fixes its layout role: it fills its parent and reports a transparent back color, and it
 * refuses assignment of either. Default sizes and spacing come from BDefaultValue.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using REX.Common;
using REX.Bridges.Common.Native;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BSplitPanel : SplitContainer, IBExtensionChildObject, IBExtensionControl
    {
        #region Private Members

        private static readonly Padding defaultMargin = BDefaultValue.Forms.BSplitPanel.BMargin;
        private static readonly Size defaultMaximumSize = BDefaultValue.Forms.BSplitPanel.BMaximumSize;
        private static readonly Size defaultMinimumSize = BDefaultValue.Forms.BSplitPanel.BMinimumSize;
        private static readonly Padding defaultPadding = BDefaultValue.Forms.BSplitPanel.BPadding;
        private static readonly Size defaultSize = BDefaultValue.Forms.BSplitPanel.BSize;

        /// <summary>
        /// Filled by the extension constructor or lazily by the Extension getter.
        /// </summary>
        private BExtension thisExtension;
        private Int32 updateCount;

        #endregion

        #region Constructor

        public BSplitPanel()
        {
            // Sets the base property directly because the Dock declared below rejects assignment.
            base.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Chains to the parameterless constructor so the Fill docking is applied here too.
        /// </summary>
        public BSplitPanel(BExtension extension)
            : this()
        {
            this.thisExtension = extension;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Does nothing before the handle exists; otherwise only the call that moves the count from
        /// 0 to 1 reaches BUser32.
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
        /// Returns false when no update is open. Each successful call lowers the count, and only
        /// the call that reaches 0 invokes BUser32.EndUpdate and, if refresh is true, Refresh.
        /// Example: after three BeginUpdate calls, the third EndUpdate is the one that repaints.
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

        protected virtual void OnExtensionChanged()
        {
        }

        #endregion

        #region Protected Properties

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

        /// <summary>
        /// All update counting goes through this virtual, so an override changes where the depth is
        /// kept.
        /// </summary>
        protected virtual Int32 UpdateCountCore
        {
            get { return this.updateCount; }
            set { this.updateCount = value; }
        }

        #endregion Protected Properties

        #region Override Properties

        [Browsable(false)]
        public override Color BackColor
        {
            // As an override, this fixed value is returned even through a Control reference; the
            // setter defers to BException instead of storing anything.
            get { return Color.Transparent; }
            set { BException.ThrowNotSupportedExceptionPropertyIsNotAssignable("BackColor", this.GetType()); }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public new DockStyle Dock
        {
            get { return DockStyle.Fill; }
            set { BException.ThrowNotSupportedExceptionPropertyIsNotAssignable("Dock", this.GetType()); }
        }

        #endregion Override Properties

        #region Public Properties

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual BExtension Extension
        {
            // A null lookup result is not stored and the search repeats on the next read; a
            // non-null result passes through the setter and triggers OnExtensionChanged.
            get
            {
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

        [Browsable(false)]
        public virtual IBExtensionObject ExtensionParentObject
        {
            // Searched again on every read.
            get { return BExtensionControl.FindExtensionParentObject(this); }
        }


        #endregion Public Properties

        #region Host Abstraction
        
        /// <summary>
        /// Dereferences Extension, so an extension must be resolvable from this control.
        /// </summary>
        [Browsable(false)]
        public virtual REX.Common.REXApplication ThisApplication
        {
            get { return this.Extension.ThisApplication; }
        }

        [Browsable(false)]
        public virtual Autodesk.REX.Common.REXContext ThisContext
        {
            get { return this.Extension.ThisContext; }
        }

        [Browsable(false)]
        public virtual REX.Common.REXExtension ThisExtension
        {
            get { return this.Extension; }
        }


        #endregion Host Abstraction

    }
}

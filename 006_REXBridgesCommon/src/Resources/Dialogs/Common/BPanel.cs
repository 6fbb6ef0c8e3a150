/*
 * Panel that joins the REX extension host: it finds its owning BExtension lazily from the control
 * tree, raises a Load event when WinForms creates the control, and nests redraw suspension with a
 * counter. BeginUpdate and EndUpdate must be paired. Only the outermost pair reaches BUser32, and
 * the closing call can trigger a Refresh. The host accessors at the end all read through
 * Extension, so they depend on that lookup succeeding. Default layout values come from
 * BDefaultValue and are read once per type.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using REX.Bridges.Common.Native;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BPanel : Panel, IBExtensionChildObject, IBExtensionControl
    {
        #region Private Members

        /// <summary>
        /// Read once when the type initializes; the Default* overrides below hand WinForms these
        /// shared values instead of the Panel built-ins.
        /// </summary>
        private static readonly Padding defaultMargin = BDefaultValue.Forms.BPanel.BMargin;
        private static readonly Size defaultMaximumSize = BDefaultValue.Forms.BPanel.BMaximumSize;
        private static readonly Size defaultMinimumSize = BDefaultValue.Forms.BPanel.BMinimumSize;
        private static readonly Padding defaultPadding = BDefaultValue.Forms.BPanel.BPadding;
        private static readonly Size defaultSize = BDefaultValue.Forms.BPanel.BSize;

        /// <summary>
        /// Backing delegate for Load, kept private so OnLoad is the only place it is invoked.
        /// </summary>
        private EventHandler loadEvent;
        private BExtension thisExtension;
        private bool loaded;
        /// <summary>
        /// Nesting depth of BeginUpdate calls, read and written through UpdateCountCore; zero means
        /// this control has not suspended redrawing.
        /// </summary>
        private int updateCount;

        #endregion

        #region Constructor

        public BPanel()
        {
        }

        /// <summary>
        /// Presets the extension so the Extension getter has no need to search the control tree;
        /// writing the field directly skips OnExtensionChanged.
        /// </summary>
        public BPanel(BExtension extension)
        {
            this.thisExtension = extension;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Counting happens only once a window handle exists; before that the call does nothing, so
        /// a later EndUpdate finds zero and returns false. Example: two calls give count 2, and
        /// BUser32.BeginUpdate runs only on the first.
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
        /// Returns false with no side effects when no BeginUpdate is open, so surplus calls cannot
        /// push the count below zero. Continuing the two-call example, the first EndUpdate drops
        /// the count to 1 and only returns true; the second reaches 0, calls BUser32.EndUpdate and
        /// then Refresh if requested.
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

        /// <summary>
        /// Closes one update level and refreshes when it was the outermost one.
        /// </summary>
        public virtual Boolean EndUpdate()
        {
            return this.EndUpdate(true);
        }

        #endregion

        #region Event Handler

        /// <summary>
        /// Ties Load to control creation: the base work runs first, then OnLoad.
        /// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            this.OnLoad();
        }

        /// <summary>
        /// Sets Loaded before invoking handlers, so a handler that reads Loaded already sees true.
        /// An override should call this base method to keep both the flag and the event.
        /// </summary>
        protected virtual void OnLoad()
        {
            this.loaded = true;

            if (this.loadEvent != null)
                this.loadEvent(this, EventArgs.Empty);
        }

        /// <summary>
        /// Hook called by the Extension setter after the stored extension actually changes; empty
        /// here.
        /// </summary>
        protected virtual void OnExtensionChanged()
        {
        }

        #endregion

        #region Public Events

        /// <summary>
        /// The Synchronized accessors lock on this instance while handlers are added or removed.
        /// </summary>
        public event EventHandler Load
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.loadEvent += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.loadEvent -= value; }
        }

        #endregion Public Events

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

        /// <summary>
        /// Virtual so a derived class can relocate the counter; BeginUpdate and EndUpdate reach it
        /// only through here.
        /// </summary>
        protected virtual Int32 UpdateCountCore
        {
            get { return this.updateCount; }
            set { this.updateCount = value; }
        }

        #endregion Protected Properties

        #region Public Properties

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual BExtension Extension
        {
            // When nothing is stored yet, looks the extension up with
            // BExtensionControl.FindExtension and stores it through the setter, which also fires
            // OnExtensionChanged. A null result leaves the field null, so the search repeats on
            // each read.
            get
            {
                if (this.thisExtension == null) 
                    this.Extension = BExtensionControl.FindExtension(this);
                return this.thisExtension;
            }
            set
            {
                // Assigning the same reference is ignored, so OnExtensionChanged runs only on a
                // real change.
                if (this.thisExtension == value)
                    return;

                this.thisExtension = value;
                this.OnExtensionChanged();
            }
        }

        [Browsable(false)]
        public virtual IBExtensionObject ExtensionParentObject
        {
            // Not cached: each read searches again through BExtensionControl.
            get { return BExtensionControl.FindExtensionParentObject(this); }
        }

        [Browsable(false)]
        public virtual Boolean Loaded
        {
            get { return this.loaded; }
        }
        
        #endregion Public Properties


        #region Host Abstraction
        
        /// <summary>
        /// These accessors read through Extension, so they need it to resolve to a non-null
        /// extension.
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

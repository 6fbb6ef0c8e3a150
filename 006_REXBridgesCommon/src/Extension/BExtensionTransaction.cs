/*
 * Tracks one edit transaction bound to the parameter that started it, keeps a text log of value
 * changes, and raises Ended when it finishes. Start binds a parameter only when none is bound. End
 * closes the transaction only for that same parameter or when cancel is true. On closing it
 * unbinds the parameter, raises Ended if the transaction was started, and clears the log. A cancel
 * request made earlier through IsCancelled is folded into the flag passed to the event.
 */
using System;



using REX.Common;

using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Extension
{
    public class BExtensionTransaction : BExtensionObject
    {
        #region Transaction

        protected EventHandler<BExtensionTransactionEndedEventArgs> EndedCore;

        #endregion

        #region Fields

		private bool _cancelled;
		private bool _started;
        private IBParameter _parameter;
        private BCollection<string> _log;

        #endregion

        #region Constructors

        public BExtensionTransaction(BExtension extension)
            : base(extension)
        {
        }

        #endregion

        #region Public

        public virtual void AppendLog(IBParameter parameter, double newValue, double oldValue)
        {
            // Example: element "Deck", bridge name "B1", change from 2 to 3 logs "Deck:B1 2 => 3".
            Log.Add(string.Format("{0}:{1} {2} => {3}", parameter.Element.Name, parameter.BridgeName, oldValue, newValue));
        }

        public virtual void Start(IBParameter parameter)
        {
            // While a parameter is bound, further Start calls are ignored, so only the End call
            // for the first parameter closes the transaction.
            if (this.Parameter == null)
            {
                _parameter = parameter;
                this.IsStartedCore = true;
            }
        }

        public virtual void Cancel()
        {
            // Passing null with cancel true ends the transaction whatever parameter started it.
            this.End(null, true);
        }

        public virtual void End(IBParameter parameter, bool cancel)
        {
            if (cancel || this.Parameter == parameter)
            {
                _parameter = null;
                // EndCore runs before the log is cleared, so Ended handlers can still read the
                // log.
                this.EndCore(cancel);

                this.Log.Clear();
            }
        }

        protected virtual void EndCore(bool cancel)
        {
            if (this.IsStarted)
            {
                this.IsStartedCore = false;
                // A pending cancel request is merged into the event flag, then reset so the next
                // transaction starts uncancelled.
                cancel |= this.IsCancelled;
                this.IsCancelledCore = false;
                // Copied to a local so the null check and the call use the same delegate.
                EventHandler<BExtensionTransactionEndedEventArgs> ended = this.EndedCore;
                if (ended != null)
                {
                    ended(this, new BExtensionTransactionEndedEventArgs(cancel));
                }
            }
        }

        #endregion

        #region Events

        public virtual event EventHandler<BExtensionTransactionEndedEventArgs> Ended
        {
            add { this.EndedCore += value; }
            remove { this.EndedCore -= value; }
        }

        #endregion

        #region Properties

		protected virtual bool IsCancelledCore
		{
			get { return _cancelled; }
			set { _cancelled = value; }
		}

        public virtual bool IsCancelled
        {
            get { return this.IsCancelledCore; }
			// The setter only ORs, so assigning false never clears a request; only EndCore resets
			// it.
			set { IsCancelledCore |= value; }
        }

        protected virtual bool IsStartedCore
        {
            get { return _started; }
			set { _started = value; }
        }

        public virtual bool IsStarted
        {
            get { return this.IsStartedCore; }
        }

        public virtual IBParameter Parameter
        {
            get { return _parameter; }
        }

        public virtual BCollection<string> Log
        {
            get
            {
                // Created on first access, so Log never returns null.
                if (_log == null) { _log = new BCollection<string>(); }
                return _log;
            }
        }

        #endregion        

    }

    public class BExtensionTransactionEndedEventArgs : EventArgs
    {
        private readonly bool _cancelled;

        public BExtensionTransactionEndedEventArgs(bool canceled)
        {
            _cancelled = canceled;
        }

        public virtual bool Cancelled { get { return _cancelled; } }
    }
}

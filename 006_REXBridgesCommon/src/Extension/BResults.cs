/*
 * Persists extension results through a BResultsSerializable wrapper. Load and save swap the
 * formatter's streaming context for one created by the wrapper during the call, then restore the
 * caller's context. Loading replaces the current wrapper with the deserialized one, so later saves
 * write that object.
 */
using System;
using System.IO;
using System.Runtime.Serialization;


using REX.Bridges.Common.Bridge;
using REX.Common;

namespace REX.Bridges.Common.Extension
{
    public class BResults : REXResults, IBExtensionObject
    {
        #region Constructors

        public BResults(BExtension extension)
            : base(extension)
        {
            // Created here so that OnLoad can call NewStreamingContext on an existing wrapper
            // before any data has been read.
            this._bresults = new BResultsSerializable(this);
        }

        #endregion

        #region Serializable

        protected override bool OnLoad(ref Stream dataStream, ref IFormatter dataFormater)
        {
            StreamingContext oldContext = dataFormater.Context;
            dataFormater.Context = this.ResultsSerializableRef.NewStreamingContext();
            // The context from the old wrapper is used while deserializing; the new object then
            // replaces it.
            this.ResultsSerializableRef = (BResultsSerializable)dataFormater.Deserialize(dataStream);
            dataFormater.Context = oldContext;
            return true;
        }

        protected override bool OnSave(ref Stream dataStream, ref IFormatter dataFormater)
        {
            // With no wrapper nothing is written, but the save still reports success.
            if (this.ResultsSerializableRef != null)
            {
                StreamingContext oldContext = dataFormater.Context;
                dataFormater.Context = this.ResultsSerializableRef.NewStreamingContext();
                dataFormater.Serialize(dataStream, this.ResultsSerializableRef);
                dataFormater.Context = oldContext;
            }
            return true;
        }

        #endregion

        #region Serializable

        private BResultsSerializable _bresults;

        protected virtual BResultsSerializable ResultsSerializableRef
        {
            get { return this._bresults; }
            set { this._bresults = value; }
        }

        #endregion

        #region IBExtension

        public virtual BExtension Extension
        {
            // Cast through object so the inherited extension reference can be returned as
            // BExtension.
            get { return (BExtension)(object)this.ThisExtension; }
        }

        #endregion
    }
}

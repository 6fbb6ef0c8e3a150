using System;

namespace DataPersistence
{
    internal class RobotData : REX.Common.REXData
    {
        // data
        internal DataModel.PersistedState state;

        ///<summary>
        /// Main data class constructor
        ///<summary>
        public RobotData(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            // Compared against VersionLoaded on load; raise it when the stored format changes.
            this.VersionCurrent = 1;

            this.state = new DataModel.PersistedState();
        }

        ///<summary>
        /// Class properties.
        ///<summary>
        public Extension.RobotExtension ThisExtension {
            get { return (Extension.RobotExtension)base.ThisExtension; }
        }

        // Methods
        ///<summary>   
        /// Called when defaults data are set.
        ///<param name="UnitsType">Default units setting. 0 = metric, 1 = imperial</param>
        ///<summary>
        protected override void OnSetDefaults(Autodesk.REX.Common.REXUnitsSystemType UnitsType)
        {
            if (UnitsType == Autodesk.REX.Common.REXUnitsSystemType.REX_IMPERIAL)
            {
                return;
            }
        }

        ///<summary>
        /// Called when data are being saved to RTD format.
        ///<param name="s">BinaryWriter stream reference</param>
        ///<summary>
        protected override Boolean OnSave(ref System.IO.BinaryWriter s)
        {
            // Nothing is written in the binary format in any mode; state is persisted only through
            // the stream and formatter overload.
            if (this.Mode == DataMode.ModeObject || this.Mode == DataMode.ModeFile || this.Mode == DataMode.ModeProject)
            {
                return true;
            }
            return true;
        }

        ///<summary>
        /// Called when data are being loaded from the RTD format.
        ///<param name="s">BinaryReader stream reference</param>
        ///<return>"true" if loading passed</return>
        ///<summary>
        protected override Boolean OnLoad(ref System.IO.BinaryReader s)
        {
            if (this.Mode == DataMode.ModeObject || this.Mode == DataMode.ModeFile || this.Mode == DataMode.ModeProject)
            {
                // Data older than version 1 is accepted without reading anything.
                if (this.VersionLoaded < 1)
                {
                    return true;
                }
                return true;
            }
            return true;
        }

        ///<summary>
        /// Called when extension data should be saved in a cross-platform format.
        ///<param name="s">Stream reference</param>
        ///<param name="f">Formatter reference</param>
        ///<return>"true" if successful</return>
        ///<summary>
        protected override Boolean OnSave(ref System.IO.Stream s, ref System.Runtime.Serialization.IFormatter f)
        {
            // A null state writes nothing, so loading such data will find no object to
            // deserialize.
            if (this.state != null)
            {
                f.Serialize(s, this.state);
            }
            return true;
        }

        ///<summary>
        /// Called when extension data should be loaded from a cross-platform format.
        ///<param name="s">Stream reference</param>
        ///<param name="f">Formatter reference</param>
        ///<return>"true" if successful</return>
        ///<summary>
        protected override Boolean OnLoad(ref System.IO.Stream s, ref System.Runtime.Serialization.IFormatter f)
        {

            // Replaces the state wholesale; the cast throws if the stream holds a different type.
            this.state = (DataModel.PersistedState)f.Deserialize(s);
            return true;
        }
    }
}

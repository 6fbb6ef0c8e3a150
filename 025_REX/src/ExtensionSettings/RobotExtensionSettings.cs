using System;
using System.Xml;
using REX.Common;
using Autodesk.REX.Common;

namespace ExtensionSettings
{
    internal class RobotExtensionSettings : REXExtensionSettings
    {
        ///<summary>
        /// Constructor
        ///</summary>
        public RobotExtensionSettings(REXExtension Ext) : base(Ext) { }

        ///<summary>
        /// This class' extension property.
        ///</summary>
        internal Extension.RobotExtension ThisExtension
        {
            get { return (Extension.RobotExtension)base.ThisExtension; }
        }

        ///<summary>
        /// Called by REX to parse the extension settings.
        ///</summary>
        public override Boolean OnParse(XmlNode Node)
        {
            // No settings are read; any settings node is accepted.
            return true;
        }
    }
}

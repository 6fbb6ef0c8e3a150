/*
 * Wraps a preferences interface assigned from outside and also exposes it as IREXPreferences2.
 */
namespace REX.Common
{
    public class REXPreferences : REXExtensionObject
    {
        private Autodesk.REX.Common.IREXPreferences PreferencesBaseVal;

        public REXPreferences(REXExtension Ext) : base(Ext) { }

        public Autodesk.REX.Common.IREXPreferences PreferencesBase
        {
            get
            {
                return PreferencesBaseVal;
            }
            set
            {
                PreferencesBaseVal = value;
            }
        }

        /// <summary>
        /// The explicit cast runs on every read: it throws InvalidCastException if the stored
        /// object lacks IREXPreferences2, and yields null while nothing is stored.
        /// </summary>
        public Autodesk.REX.Common.IREXPreferences2 PreferencesBase2
        {
            get
            {
                return (Autodesk.REX.Common.IREXPreferences2)PreferencesBaseVal;
            }
        }
    }
}

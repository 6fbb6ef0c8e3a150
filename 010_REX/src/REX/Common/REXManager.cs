/*
 * Holds an IREXManager supplied from outside; ManagerBase stays null until a caller assigns it.
 */
namespace REX.Common
{
    public class REXManager : REXExtensionObject
    {
        private Autodesk.REX.Common.IREXManager ManagerBaseVal;
        public REXManager(REXExtension Ext) : base(Ext) { }

        public Autodesk.REX.Common.IREXManager ManagerBase
        {
            get
            {
                return ManagerBaseVal;
            }
            set
            {
                ManagerBaseVal = value;
            }
        }
    }
}


/*
 * Foundation application for bridge extensions; the static constructor reads
 * BEnvironment.ThisEnvironment so its getter runs before the class is first used, and
 * GetApplication returns ApplicationRef as REXApplication, or null when it is another type.
 */
using REX.Common;

using REX.Bridges.Common.Collections;

namespace REX.Bridges.Common.Extension
{
    public class BFoundationApplication : REXFoundationApplication
    {
        static BFoundationApplication()
        {
            var instance = BEnvironment.ThisEnvironment;
        }

        public BFoundationApplication()
            : base()
        {

        }

        #region Application

        public virtual REXApplication GetApplication()
        {
            REXApplication result = this.ApplicationRef as REXApplication;
            return result;
        }

        #endregion
    }

}

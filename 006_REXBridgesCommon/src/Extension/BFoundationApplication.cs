using Autodesk.REX.Framework;

using REX.Common;

using REX.Bridges.Common.Debugging;
using Constants = REX.Bridges.Common.Debugging.Constants;
using REX.Bridges.Common.Element;
using REX.Bridges.Common.Command;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Calculator;

namespace REX.Bridges.Common.Extension
{
    public class BFoundationApplication : REXFoundationApplication
    {
        static BFoundationApplication()
        {
            BEnvironment instance = BEnvironment.ThisEnvironment;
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

/*
 * Declares a class whose only members are a private BExtensionRevit field and a parameterless
 * constructor that calls the base constructor.
 */
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Rx = Autodesk.Revit.DB;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using Road = RoadDataModel.Road;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    public class REVITAPITEST
    {
        #region Instances

        // Instances
        private BExtensionRevit ExtensionRevit;
        #endregion

        #region Methods

        // Constructors

        public REVITAPITEST()
            : base()
        { }

        #endregion
    }
}

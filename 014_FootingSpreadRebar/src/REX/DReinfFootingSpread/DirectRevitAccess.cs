using System;

using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;

using Autodesk.REX.Common;
using REX.Common;
using RexConfiguration;

namespace REX.DReinfFootingSpread
{
    /// <summary>
    /// BIM-host command of the spread-footing module: it presets a REX context from the command
    /// data and the selected footings, loads the engine and shows the module's Application.
    /// </summary>
    [TransactionAttribute(TransactionMode.Automatic)]
    [RegenerationAttribute(RegenerationOption.Automatic)]
    public class DirectRevitAccess : IExternalCommand
    {
        Application application;

        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            try
            {
                application = new Application();
                REXContext Context = new REXContext();
                Context.Control.Mode = REXMode.Editing;
                Context.Control.ControlMode = REXControlMode.Revit;
                new REX.Common.REXDirectRevitAccess().PresetContext(ref commandData, ref message,
                    ref elements, ref Context);

                REXEnvironment Environment = new REXEnvironment(RexConstants.GetServiceName());

                if (Environment.LoadEngine(ref Context))
                {
                    if (application.Create(ref Context))
                    {
                        application.Show();
                    }
                }
                // OK and Cancel both count as success, an extension Error becomes Cancelled, and
                // anything else becomes Failed.
                if (Context.Extension.Result == REXResultType.OK || Context.Extension.Result == REXResultType.Cancel)
                {
                    return Result.Succeeded;
                }
                else if (Context.Extension.Result == REXResultType.Error)
                {
                    return Result.Cancelled;
                }
                else
                {
                    return Result.Failed;
                }
            }
            catch (Exception exc)
            {
                message = exc.Message;
                return Result.Failed;
            }
        }
    }
}

// revit
using Autodesk.Revit;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
// other
using Autodesk.REX.Common;
using REX.API.Common;
using REX.Common;
using REX.DReinfBeam.Resources.Strings;

namespace REX.DReinfBeam
{
    /// <summary>
    /// The Automatic transaction mode lets Revit open and commit the transaction around Execute.
    /// </summary>
    [Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Automatic)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    public class DirectRevitAccess : Autodesk.Revit.UI.IExternalCommand
    {
        // environment interface
        private Application REXInterface;

        /// <summary>
        /// Command execution of direct access command
        /// </summary>
        /// <param name="commandData">ExternalCommandData object</param>
        /// <param name="message">Message to return</param>
        /// <param name="elements">ElementSet</param>
        /// <returns></returns>
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData commandData, ref string message, Autodesk.Revit.DB.ElementSet elements)
        {
            // command execution
            try
            {
                // application interface
                REXInterface = new Application();
                
                // context
                REXContext pContext = new REXContext();
                // The control mode must be set before PresetContext and LoadEngine, which receive
                // this context by reference.
                pContext.Control.Mode = REXMode.PFS;
                pContext.Control.ControlMode = REXControlMode.INTERFACE; // after engine load /run direct revit control

                // presets
                new REXDirectRevitAccess().PresetContext(ref commandData, ref message, ref elements, ref pContext);
                
                // Load engine
                REXEnvironment pEnvironment = new REXEnvironment(EngineLocator.GetEngineName());
                // The interface is created and shown only if the engine loads. On failure the
                // result is still taken from the context.
                if ( pEnvironment.LoadEngine(ref pContext) == true)
                {
                    // interface is ready
                    if (REXInterface.Create(ref pContext) == true)
                        REXInterface.Show();
                }

                // evaluate result
                if (pContext.Extension.Result == REXResultType.OK ||
                    pContext.Extension.Result == REXResultType.INFORMATION) // is OK
                {
                    // macro was done successfully
                    return Autodesk.Revit.UI.Result.Succeeded;
                }
                else if (pContext.Extension.Result == REXResultType.WARNING) // WARNING
                {
                    // macro was done with warnings
                    return Autodesk.Revit.UI.Result.Cancelled;
                }
                else // ERROR
                {
                    // macro was finished with errors
                    return Autodesk.Revit.UI.Result.Failed;
                }
            }
            catch (System.Exception e)
            {
                // Every exception is logged and turned into Failed with its message, so nothing
                // propagates out to Revit.
                Logging.Logger.Write(Logging.Logger.LogSeverity.Error, e.Message);
                
                message = e.Message;
                return Autodesk.Revit.UI.Result.Failed;
            }
        }
    }
}

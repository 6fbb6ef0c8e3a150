/*
 * Starts a REX extension from a Revit external command. Execute hooks an assembly resolver into
 * the current AppDomain and then calls ExecuteEx. ExecuteEx fills a REXContext with the command
 * data, the elements, the message and the document's unit system. It loads the engine, then
 * creates and shows mApplication, and turns the extension's result into a Revit Result. Any
 * exception yields Failed, and its text is passed back through message.
 */
using System;
using System.Reflection;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.REX.Common;
using ExtensionAccessor;
using REX.Common;


namespace REX.DSteelConnB2CEP
{
  [Transaction(TransactionMode.Automatic), Regeneration(RegenerationOption.Automatic)]
  public class DirectRevitAccess : IExternalCommand
  {
    private Application mApplication;

    public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
    {
      AppDomain CurrentDomain = AppDomain.CurrentDomain;
      // The handler is attached before ExecuteEx runs, so the assemblies its body needs can be
      // found through ResolveAssembly.
      CurrentDomain.AssemblyResolve += new ResolveEventHandler(ResolveAssembly);
      return ExecuteEx(commandData, ref message, elements);
    }

    private Assembly ResolveAssembly(object Sender, ResolveEventArgs Args)
    {
      // Configuration is initialised on every resolve request, so the version name passed on is
      // always available.
      REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
      return REXAssemblies.Resolve(Sender, Args, REXConfiguration.Control.VersionName, Assembly.GetExecutingAssembly());
    }

    public Result ExecuteEx(ExternalCommandData commandData, ref string message, ElementSet elements)
    {
      Result result;
      
      try
      {
        mApplication = new Application();

        REXContext lContext = new REXContext();

        lContext.Control.Mode         = REXMode.rmRelative;
        lContext.Control.ControlMode  = REXControlMode.rcmAne;
        lContext.Product.Type         = REXInterfaceType.ritRevit;
        
        lContext.Product.Objects.Add("ExternalCommandData", commandData);
        lContext.Product.Objects.Add("Elements", elements);
        // This stores the incoming text, and later changes to the context do not write back to
        // message.
        lContext.Product.Data.Add("Message", message);
          
        //Units
        if (commandData.Application.ActiveUIDocument.Document.DisplayUnitSystem == DisplayUnit.IMPERIAL)
        {
          // Imperial display units choose the imperial system, and every other value falls back to
          // metric.
          lContext.Control.UnitsSystem = REXUnitsSystemType.Imperial;
        }
        else
        {
          lContext.Control.UnitsSystem = REXUnitsSystemType.Metric;
        }

        lContext.Control.Parent = null;

        //Load engine
        REXEnvironment lEnvironment = new REXEnvironment(REX.Common.REXConst.ENG_DedicatedVersionName);

        if (lEnvironment.LoadEngine(ref lContext))
        {
          // Create runs only after LoadEngine succeeds, and Show runs only if Create succeeds.
          if (mApplication.Create(ref lContext))
          {
            mApplication.Show();
          }
        }
        // Ok and OkModify both count as success, Cancel maps to Cancelled, and any other value
        // maps to Failed.
        if (lContext.Extension.Result == REXResultType.Ok || lContext.Extension.Result == REXResultType.OkModify)
        {
          result = Result.Succeeded;
        }
        else if (lContext.Extension.Result == REXResultType.Cancel)
        {
          result = Result.Cancelled;
        }
        else
        {
          result = Result.Failed;
        }
      }
      catch (Exception exception)
      {
        message = exception.Message;
        result  = Result.Failed;
      }

      return result;
    }
    
  }
}

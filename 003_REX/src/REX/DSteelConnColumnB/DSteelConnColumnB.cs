/*
 * Runs a Revit external command that packs the command data, the element set, the message and the
 * document's display units into a REX context. It then loads the REX engine and, only if loading
 * and creation both succeed, shows the application. The result the extension leaves in the context
 * is mapped to Revit's Succeeded, Cancelled or Failed. FoundationApplication hands the REX layer
 * its column-base extension, passes text lookups to it and reports fixed version strings.
 */
using System;
using System.Windows.Forms;

using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;

namespace REX.DSteelConnColumnB
{
   [TransactionAttribute(TransactionMode.Automatic)]
   [RegenerationAttribute(RegenerationOption.Manual)]
   public class DirectRevitAccess : IExternalCommand
   {
      /// <summary>
      /// Replaced on every Execute call and used only within that call.
      /// </summary>
      private Application applicationEngine;

      public Autodesk.Revit.UI.Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
      {
         try
         {
            // create the host Revit Application
            applicationEngine = new Application();

            // create the REX Context Container
            Autodesk.REX.Common.REXContext context = new Autodesk.REX.Common.REXContext();
            // The engine runs interactively as a modal dialog, and Parent is left null below, so
            // no owner window is given.
            context.Control.Mode = Autodesk.REX.Common.REXMode.Interactive;
            context.Control.ControlMode = Autodesk.REX.Common.REXControlMode.ModalDialog;

            context.Product.Type = Autodesk.REX.Common.REXInterfaceType.API;
            // The engine can fetch the command data and elements back by these keys. The message
            // goes in as a value, and the ref parameter itself is written only in the catch block.
            context.Product.Objects.Add("ExternalCommandData", commandData);
            context.Product.Objects.Add("Elements", elements);
            context.Product.Data.Add("Message", message);

            // Metric display units select SI, and any other display unit system falls back to US.
            if (commandData.Application.ActiveUIDocument.Document.DisplayUnitSystem == DisplayUnit.METRIC)
               context.Control.UnitsSystem = Autodesk.REX.Common.REXUnitsSystemType.SI;
            else
               context.Control.UnitsSystem = Autodesk.REX.Common.REXUnitsSystemType.US;

            context.Control.Parent = null;

            Autodesk.REX.Common.REXEnvironment Env =
                new Autodesk.REX.Common.REXEnvironment(REX.Common.REXConst.ENG_DedicatedVersionName);

            // invoke REX
            if (Env.LoadEngine(ref context))
               if (applicationEngine.Create(ref context))
                  applicationEngine.Show();

            // This is read even when loading or creation failed, so the outcome then rests on
            // whatever result the context already holds. Ok or Warning gives Succeeded, Canceled
            // gives Cancelled, and anything else gives Failed.
            if (context.Extension.Result == Autodesk.REX.Common.REXResultType.Ok || context.Extension.Result == Autodesk.REX.Common.REXResultType.Warning)
               return Result.Succeeded;
            else
               if (context.Extension.Result == Autodesk.REX.Common.REXResultType.Canceled)
                  return Result.Cancelled;
               else
                  return Result.Failed;
         }
         catch (Exception exception)
         {
            // Any exception from setup, the engine or the dialog reaches Revit as the message
            // text, and the command fails.
            message = exception.Message;
            return Result.Failed;
         }
      }
   }

   /// <summary>
   /// Class FoundationApplication
   /// </summary>
   public class FoundationApplication : REX.Common.REXApplication
   {
      // application extension
      private ColumnBaseJoint.ColumnBaseExtension m_Extension;

      /// <summary>
      /// The extension is built once, with this application as its owner, so GetExtension returns
      /// the same instance each time.
      /// </summary>
      public FoundationApplication()
      {
         // create instance of REX required classes
         m_Extension = new ColumnBaseJoint.ColumnBaseExtension(this);
      }

      public override REX.Common.REXExtension GetExtension()
      {
         return m_Extension;
      }

      public override string GetText(string Name)
      {
         // Looks the name up through the extension's OnGetText.
         return GetExtension().OnGetText(Name);
      }

      /// <summary>
      /// Retrieves product information.
      /// </summary>
      /// <param name="Version">The type used to retrieve the information.</param>
      /// <returns>Returns product information.</returns>
      public override string GetVersion(Autodesk.REX.Common.REXVersionType Version)
      {
         // Main, ProductValue and Date share one version string.
         switch (Version)
         {
            case Autodesk.REX.Common.REXVersionType.Main:
            case Autodesk.REX.Common.REXVersionType.ProductValue:
            case Autodesk.REX.Common.REXVersionType.Date:
               // Dedicated Software version
               return "1.0";
            case Autodesk.REX.Common.REXVersionType.CHMLibraryValue:
               // CHM library version
               return "1.1";
            case Autodesk.REX.Common.REXVersionType.ModulesValue:
               // modules versions
               return "1.5";
         };

         // Any version type not matched above yields an empty string rather than null.
         return "";
      }
   }
}

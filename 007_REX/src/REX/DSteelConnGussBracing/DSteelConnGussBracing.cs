/*
 * Starts the gusset bracing module as a standalone REX application. Application creates one
 * BracingExtension, passing itself, and answers the host's requests for extension, version and
 * text by returning that instance or forwarding to it. ExtensionModule.Run builds a context, loads
 * the engine named by EngineLocator, creates the application and shows it, and returns false on
 * any failure.
 */
using System;
using Autodesk.REX.Common;
using REX.Common;

namespace REX.DSteelConnGussBracing
{
    public class Application : REXApplication
    {
        /// <summary>
        /// Created once in the constructor and returned unchanged by GetExtension, so the host
        /// always sees the same extension.
        /// </summary>
        private SteelConnBracing.BracingExtension extension;

        public Application()
        {
            this.extension = new SteelConnBracing.BracingExtension(this);
        }

        public override REXExtension GetExtension()
        {
            return this.extension;
        }

        public override string GetVersion(REXVersionType Version)
        {
            switch (Version)
            {
                // Autodesk and Release share one version string; any type not listed falls through
                // to an empty string.
                case REXVersionType.Autodesk:
                case REXVersionType.Release:
                    return "1.0";

                case REXVersionType.Test:
                    return "1.1";

                case REXVersionType.Streaming:
                    return "1.5";
            }
            return string.Empty;
        }

        public override string GetText(string Name)
        {
            return this.extension.OnGetText(Name);
        }
    }
}

namespace REX.DSteelConnGussBracing
{
    using Autodesk.REX.Common;
    using SteelConnBracing;
    using REX.Common;
    using System;

    public class ExtensionModule
    {
        private REX.DSteelConnGussBracing.Application application;

        public bool Run()
        {
            bool flag;
            try
            {
                this.application = new REX.DSteelConnGussBracing.Application();
                REXContext context = new REXContext();
                context.Control.Mode = REXMode.REX_EM_standalone;
                context.Control.ControlMode = REXControlMode.REX_ECM_view_plate;
                context.Product.Type = REXInterfaceType.REX_IT_autocad;
                context.Control.Parent = null;
                // The && short-circuits, so Create runs only after the engine loads, and Show runs
                // only when both succeed.
                if ((new REXEnvironment(EngineLocator.GetGussetBracingEngineName()).LoadEngine(ref context) && this.application.Create(ref context)))
                {
                    this.application.Show();
                    return true;
                }
                flag = false;
            }
            catch(Exception)
            {
                // Any exception during setup is swallowed and reported as false.
                flag = false;
            }
            return flag;
        }
    }
}

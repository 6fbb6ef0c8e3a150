/*
 * Connects a REX extension to Robot. REXRobotAccess keeps the REX application and, only when the
 * running product type is Robot, hands Initialize, Create, Update and Destroy to a
 * REXRobotContextAccess. That helper exists only after Initialize, so Initialize must run before
 * Create, Update or Destroy in a Robot host. The Robot COM object is resolved lazily: a held
 * object first, then the context product's "RobotApplication" entry, then a new COM instance. A
 * parameters proxy is built on first use and cleaned up on Destroy or Detach.
 */
namespace REX.Common
{
    using System;
    using Logging;
    using System.Windows.Forms;
    using REX.Common;
    using REX.Common.Robot.Parameters;
    using RobotOM;
    using RobotUnits;
    using Autodesk.REX.Common;
    using Autodesk.Common.AResourcesControl;
    using REX.Reinforcement;

    /// <summary>
    /// Access to Robot classes
    /// </summary>
    public class REXRobotAccess : IREXExtensionAccess, IREXExtensionAccess2, IREXExtensionAccess3
    {
        /// <summary> Access to REX application </summary>
        private REXApplication m_REXApplication;
        /// <summary> Extension </summary>
        private REXExtension m_ThisExtension;
        /// <summary> Robot application interface </summary>
        private COMObject m_RobotApplication = new COMObject();
        /// <summary> Access to context </summary>
        private REXRobotContextAccess m_ContextAccess;
        /// <summary> REX robot parameters proxy </summary>
        private REXParametersProxy m_REXParametersProxy;
        /// <summary>
        /// REX Robot Parameters flag.
        /// If TRUE object accesses REX Robot Parameters. Default value is TRUE.
        /// </summary>
        public bool UsingParameters = true;

        /// <summary>
        /// Initialize access
        /// </summary>
        public REXRobotAccess(REXApplication App)
        {
            m_REXApplication = App;
        }

        /// <summary>
        /// Initialize access
        /// </summary>
        public void Initialize()
        {
            // Set before the context access is built, because REXRobotContextAccess.Initialize
            // reaches Robot through ThisExtension.Robot.
            m_ThisExtension = m_REXApplication.ThisExtension;
            // In other hosts m_ContextAccess stays null; Create, Update and Destroy test the same
            // condition, so they never reach it.
            if (m_REXApplication.Context2.Product.Type == REXInterfaceType.Robot)
            {
                m_ContextAccess = new REXRobotContextAccess(this);
                m_ContextAccess.Initialize();
            }
        }

        /// <summary>
        /// Create access
        /// </summary>
        public bool Create()
        {
            try
            {
                REXApplication App = m_REXApplication;      // Get application
                App.GetExtension();                         // Loads application extension 
                if (App.Context2.Product.Type == REXInterfaceType.Robot)
                {
                    return m_ContextAccess.Create();
                }
                else
                {
                    // Outside Robot, the extension's Robot settings context may switch
                    // UsingParameters. It does so only when that context exists and its Parameters
                    // value was actually read; otherwise the default true stays.
                    REXExtensionSettingsContext settings = m_REXApplication.GetExtension().GetSettings().FindContext(REXInterfaceType.Robot.ToString());
                    if (settings != null && settings.ReadStatus.Parameters)
                    {
                        UsingParameters = settings.Parameters;
                    }
                }
            }
            catch (System.Exception e)
            {
                Logger.Trace("");
                // Any exception from loading the extension or creating the context is logged and
                // returned as false, not rethrown.
                Logger.Log(Logger.LogSeverity.Error, "Error create REXRobotAccess!", e);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Update access
        /// </summary>
        public void Update()
        {
            if (m_REXApplication.Context2.Product.Type == REXInterfaceType.Robot)
            {
                m_ContextAccess.Update();
            }
        }

        /// <summary>
        /// Destroy access
        /// </summary>
        public bool Destroy()
        {
            // Destroy context
            if (m_REXApplication.Context2.Product.Type == REXInterfaceType.Robot)
            {
                // The context is destroyed before parameters are released; both steps are skipped
                // when nothing was set up, and the result is always true.
                m_ContextAccess.Destroy();
            }

            // Release REX parameters
            if (UsingParameters)
            {
                if (m_REXParametersProxy != null)
                {
                    // Runs only when the Parameters getter created a proxy.
                    ReleaseREXParameters();
                }
            }
            return true;
        }

        /// <summary>
        /// Detach access
        /// </summary>
        public void Detach()
        {
            // Release REX parameters
            if (UsingParameters)
            {
                if (m_REXParametersProxy != null)
                {
                    // Detach releases only parameters and leaves the context and the Robot object
                    // alone.
                    ReleaseREXParameters();
                }
            }
        }

        /// <summary>
        /// Connect with Robot application
        /// </summary>
        public bool Connect()
        {
            if (m_RobotApplication.Object == null)
            {
                try
                {
                    if (m_RobotApplication.Object == null)
                    {
                        // Starts a Robot instance through COM. A failure is logged at Info level
                        // only, so the caller sees just a false return.
                        m_RobotApplication.Create("Robot.Application");
                    }
                }
                catch (System.Exception e)
                {
                    Logger.Trace("");
                    Logger.Info("Impossible to create object RobotApplication!", e);
                }
            }

            // Return Ok
            return (m_RobotApplication.Object != null);
        }

        /// <summary>
        /// Event from application
        /// </summary>
        public bool Event(REXAccess.REXAccessEvent Ev)
        {
            // Events are ignored and always accepted.
            return true;
        }


        /// <summary>
        /// Get Robot application interface
        /// </summary>
        public object RobotApplication
        {
            get
            {
                // Resolution order: a held object is returned at once. Otherwise the object the
                // host published under "RobotApplication" is taken. Only if that key is absent is
                // a new instance started.
                if (isConnected)
                {
                    return m_RobotApplication.Object;
                }
                else
                {
                    object o;
                    if (m_REXApplication.ContextProduct2.Objects.TryGetValue("RobotApplication", out o))
                    {
                        // Stored so later calls take the fast connected path.
                        m_RobotApplication.Object = o;
                        return m_RobotApplication.Object;
                    }
                    else
                    {
                        if (isConnected == false)
                        {
                            Connect();
                        }
                        // Can still be null if Connect failed, so callers must check.
                        return m_RobotApplication.Object;
                    }
                }

            }
        }

        /// <summary>
        /// Get robot application interface 
        /// </summary>
        private bool isConnected
        {
            get
            {
                return (m_RobotApplication.Object != null);
            }
        }

        /// <summary>
        /// Get REX Robot Parameters.
        /// </summary>
        public REXParameters Parameters
        {
            get
            {
                if (UsingParameters)
                {
                    // Created and set up from the extension once, on first access; later calls
                    // reuse the same proxy.
                    if (m_REXParametersProxy == null)
                    {
                        m_REXParametersProxy = new REXParametersProxy();
                        m_REXParametersProxy.Parameters.Setup(m_REXApplication.GetExtension());
                    }
                }
                return m_REXParametersProxy.Parameters;
            }
        }

        /// <summary>
        /// Release parameters
        /// </summary>
        private void ReleaseREXParameters()
        {
            if (m_REXParametersProxy != null)
            {
                // Cleanup runs but the proxy reference is kept, so a later Parameters call returns
                // this proxy without a second Setup.
                m_REXParametersProxy.Parameters.Cleanup();
            }
        }

        /// <summary>
        /// Get this extension
        /// </summary>
        public REXExtension ThisExtension
        {
            get { return m_ThisExtension; }
            // Replacing the extension changes the object REXRobotContextAccess reads Robot
            // through.
            set { m_ThisExtension = value; }
        }

        /// <summary>
        /// Get application
        /// </summary>
        public REXApplication ThisApplication
        {
            get
            {
                return m_REXApplication;
            }
        }

        /// <summary>
        /// Get current context
        /// </summary>
        public REXContext ThisContext
        {
            get
            {
                // Returns the live Context2, so writes to Control by the context access change the
                // application's own context.
                return m_REXApplication.Context2;
            }
        }
    }

    /// <summary>
    /// Robot-hosted half of the access: copies Robot's data language and unit system into the REX
    /// context and keeps units in sync. It is created and driven only by REXRobotAccess.
    /// </summary>
    public class REXRobotContextAccess : IREXExtensionAccess, IREXExtensionAccess2
    {
        /// <summary> Access to Robot </summary>
        private REXRobotAccess m_ContextAccess;

        public REXRobotContextAccess(REXRobotAccess ContextAccess)
        {
            m_ContextAccess = ContextAccess;
        }

        /// <summary>
        /// Event from application
        /// </summary>
        public bool Event(REXAccess.REXAccessEvent Ev)
        {
            return true;
        }

        /// <summary>
        /// Initialize access
        /// </summary>
        public void Initialize()
        {
            // If Robot is not reachable, nothing is written and the context keeps its previous
            // language and units.
            RobotOM.RobotApplication oRobotApplication = (RobotOM.RobotApplication)m_ContextAccess.ThisExtension.Robot.RobotApplication;
            if (oRobotApplication != null)
            {
                // Get language
                int Language = (int)oRobotApplication.Preferences.GetLanguage(IRobotLanguage.I_L_DATA);

                // Set Language
                m_ContextAccess.ThisContext.Control.Language = Language;
                // Derived from the language stored on the line before, so the two assignments must
                // stay in this order.
                m_ContextAccess.ThisContext.Control.CultureInfoName = Manager.GetCultureInfoName(m_ContextAccess.ThisContext.Control.Language);

                // Set UnitsSystem
                if (oRobotApplication.Project.Preferences.Units.UseMetricAsDefault)
                {
                    // Only two outcomes: Metric when the project uses metric as default, Imperial
                    // in every other case.
                    m_ContextAccess.ThisContext.Control.UnitsSystem = REXUnitsSystemType.Metric;
                }
                else
                {
                    m_ContextAccess.ThisContext.Control.UnitsSystem = REXUnitsSystemType.Imperial;
                }
            }
        }

        /// <summary>
        /// Create access
        /// </summary>
        public bool Create()
        {
            // A new synchronizer is made per call and nothing is kept; Create applies the active
            // project's units, while Update runs a full synchronization.
            UnitsSynchronizer Synchronizer = new UnitsSynchronizer(m_ContextAccess.ThisExtension);
            Synchronizer.ApplyActiveProject();
            return true;
        }

        /// <summary>
        /// Update access
        /// </summary>
        public void Update()
        {
            UnitsSynchronizer Synchronizer = new UnitsSynchronizer(m_ContextAccess.ThisExtension);
            Synchronizer.Run();
        }

        /// <summary>
        /// Destroy access
        /// </summary>
        public bool Destroy()
        {
            // Nothing is held here, so there is nothing to release.
            return true;
        }
    }
}

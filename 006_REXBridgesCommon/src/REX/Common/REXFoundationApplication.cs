using System;
using System.Windows.Forms;
using Autodesk.REX.Common;
using System.Reflection;

namespace REX.Common
{
    /// <summary>
    /// REX应用程序的基类。构造时注册程序集解析处理以加载REX库，并将所有调用转发给应用程序启动类。
    /// </summary>
    public class REXFoundationApplication : IREXApplication, IREXApplication2
    {
        /// <summary>
        /// 应用程序启动类引用
        /// </summary>
        protected IREXApplication2 ApplicationRef;


        /// <summary>
        /// 构造函数中注册程序集解析处理以加载REX库，然后创建应用程序。
        /// </summary>
        public REXFoundationApplication()
        {
            System.AppDomain currentDomain = System.AppDomain.CurrentDomain;
            // The resolver is registered before OnCreateApplication so REX libraries needed while
            // creating the application can be found; it runs on every failed assembly load in the
            // domain.
            currentDomain.AssemblyResolve += (sender, e) =>
            {
                // Configuration is initialized inside the handler, on each resolve request, before
                // REXAssemblies is asked to locate the assembly.
                REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
                Assembly assembl = REXAssemblies.Resolve(sender, e, REX.Common.REXConst.ENG_DedicatedVersionName, Assembly.GetExecutingAssembly());
                return assembl;
            };
            // A virtual call from the constructor runs before derived constructors; derived
            // classes must not rely on their own constructor state here.
            this.OnCreateApplication();
        }

        /// <summary>
        /// Override this method to create the application instance assigned to ApplicationRef.
        /// </summary>
        protected virtual void OnCreateApplication() 
        {
            return;
        }

        #region IREXApplication2 成员
        /// <summary>
        /// Create a non-modal application. If the application has already been created, just show it.
        /// </summary>
        /// <param name="AppContext">The REXContext data structure.</param>
        /// <returns></returns>
        public bool Create(ref REXContext AppContext)
        {
            // An unnamed extension takes its module's name (the name its assembly had) before the call is forwarded.
            if (AppContext.Extension.Name == null || AppContext.Extension.Name == "")
                AppContext.Extension.Name = GetType().Namespace;
            // ApplicationRef is set only by an OnCreateApplication override; the base version
            // leaves it null and every forwarded call then throws.
            return ApplicationRef.Create(ref AppContext);
        }
        /// <summary>
        /// Show the application as a modal dialog.
        /// </summary>
        /// <param name="AppContext">The REXContext data structure.</param>
        /// <returns></returns>
        public bool Modal(ref REXContext AppContext)
        {
            if (AppContext.Extension.Name == null || AppContext.Extension.Name == "")
                AppContext.Extension.Name = GetType().Namespace;
            return ApplicationRef.Modal(ref AppContext);
        }
        /// <summary>
        /// Close the application.
        /// </summary>
        public void Close()
        {
            ApplicationRef.Close();
        }

        /// <summary>
        /// Executes a command in the application.
        /// </summary>
        /// <param name="CommandStruct"></param>
        /// <returns></returns>
        public object Command(ref Autodesk.REX.Common.REXCommand CommandStruct)
        {
            return ApplicationRef.Command(ref CommandStruct);
        }
        /// <summary>
        /// Get the UserControl for Tabster and Tab embedding.
        /// </summary>
        /// <returns></returns>
        public UserControl Control()
        {
            return ApplicationRef.Control();
        }

        /// <summary>
        /// Create a non-modal application. If the application has already been created, just show it.
        /// </summary>
        /// <param name="AppContext">The REXContext data structure.</param>
        /// <returns></returns>
        public bool Create(ref REXApplicationContext AppContext)
        {
            return ApplicationRef.Create(ref AppContext);
        }
        /// <summary>
        /// Passes an event to the application.
        /// </summary>
        /// <param name="EventStruct"></param>
        /// <returns></returns>
        public object Event(ref REXEvent EventStruct)
        {
            return ApplicationRef.Event(ref EventStruct);
        }
        /// <summary>
        /// Show the application as a modal dialog.
        /// </summary>
        /// <param name="AppContext">The REXContext data structure.</param>
        /// <returns></returns>
        public bool Modal(ref REXApplicationContext AppContext)
        {
            return ApplicationRef.Modal(ref AppContext);
        }
        /// <summary>
        /// Show the application if it is open.
        /// </summary>
        /// <returns>True if there is an open instance and it is successfully shown. False, otherwise.</returns>
        public bool Show()
        {
            return ApplicationRef.Show();
        }

        #endregion
    }
}

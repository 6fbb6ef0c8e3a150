/*
 * Loads a named standard extension and runs it without UI on behalf of the owning extension.
 * Create first builds a context from the owner's context and registers it as the API run context.
 * It then passes the selection to the extension's API when that API accepts one, sets the REX_NoUI
 * reference and calls the extension's own Create, keeping the instance, context and API in fields.
 * Module reads the created extension back as T, and Close tears the instance down and resets those
 * fields. Close, ApplicationCore and Module read the instance without a null check, so they expect
 * a Create that got as far as loading it.
 */
using System;
using System.Collections.Generic;

namespace REX.Bridges.Common.Extension
{
    public class REXExtensionModule<T> : REX.Common.REXExtensionObject
        where T : REX.Common.REXExtension
    {
        #region Member Variables

        Autodesk.REX.Common.REXApplicationInstance _ApplicationInstanceCore;

        Autodesk.REX.Common.REXContext _ContextCore;

        REX.API.IExtensionAPI _APICore;

        /// <summary>
        /// Set only when the extension's own Create returns true, and reset by Close.
        /// </summary>
        bool _Created;

        readonly string _ModuleName;

        #endregion

        #region Constructors

        public REXExtensionModule(REX.Common.REXExtension extension, string extensionModuleName)
            : base(extension)
        {
            _ModuleName = extensionModuleName;
        }

        #endregion

        #region Methods (3)

        // Public Methods (3) 
        
        public virtual bool Create(params object[] selectionItems)
        {
            // The cast selects the IEnumerable overload rather than this one, so the array of
            // items is passed on as a single sequence.
            return Create((IEnumerable<object>)selectionItems);
        }
        
        public virtual bool Create(IEnumerable<object> selectionItems)
        {
            try
            {
                // When no instance loads, everything below is skipped and the method returns
                // whatever _Created already holds.
                _ApplicationInstanceCore = REX.Common.REXAccessibility.LoadStandardExtension(ModuleName);
                
                if (null != ApplicationInstanceCore)
                {
                    var context = base.ThisContext;
                    
                    Autodesk.REX.Common.REXContext tmpContext = new Autodesk.REX.Common.REXContext();
                    // Fills the fresh context from the owning extension's context; this new
                    // context, not the owner's, is the one stored and passed on.
                    Autodesk.REX.Common.REXContext.Set(ref tmpContext, ref context, false);

                    _ContextCore = tmpContext;

                    // Registered as the API run context before the API object is queried and
                    // before the extension is created.
                    REX.Common.REXController.SetAPIRunContext(ref tmpContext);

                    _APICore = REX.Common.REXController.QueryAPIObject(ApplicationInstanceCore.Extension) as REX.API.IExtensionAPI;

                    if (null != this.APICore)
                    {
                        var selection = this.APICore as REX.API.Interfaces.ISelection;
                        
                        if (null != selection)
                        {
                            // Copying into a List<object> gives the API a list even when the items
                            // came as an array or a lazy sequence; an empty input gives an empty
                            // list.
                            List<object> table = new List<object>(selectionItems);

                            selection.Objects = table;
                        }

                        // Set on the stored context before the extension's Create runs, and that
                        // call receives the same context.
                        ContextCore.Extension.References["REX_NoUI"] = true;

                        if (ApplicationInstanceCore.Extension.Create(ref tmpContext))
                        {
                            _Created = true;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // The exception is discarded, so a failure shows only through the returned flag.
                e.ToString();
            }

            return _Created;
        }
        
        public virtual void Close()
        {
            // ApplicationCore is null when the extension is neither a REXApplication nor a
            // BFoundationApplication, and in that case only the instance is freed.
            if (null != ApplicationCore)
            {
                ApplicationCore.Close();
            }
            
            ApplicationInstanceCore.FreeExtension();
            
            // Clearing the fields sets Created back to false, so the module can be created again.
            _ApplicationInstanceCore = null;
            _ContextCore = null;
            _APICore = null;
            _Created = false;
        }
        #endregion

        #region Properties (7)

        // Protected Properties (4) 
        
        protected virtual Autodesk.REX.Common.REXApplicationInstance ApplicationInstanceCore
        {
            get
            {
                return _ApplicationInstanceCore;
            }
        }
        
        protected virtual REX.Common.REXApplication ApplicationCore
        {
            get
            {
                // The extension is used directly when it is a REXApplication. Otherwise a
                // BFoundationApplication is asked for its application, and any other type gives
                // null.
                REX.Common.REXApplication app = ApplicationInstanceCore.Extension as REX.Common.REXApplication;

                if (null == app)
                {
                    BFoundationApplication browseBack = ApplicationInstanceCore.Extension as BFoundationApplication;
                    if (null != browseBack)
                    {
                        app = browseBack.GetApplication();
                    }
                }

                return app;
            }
        }

        protected virtual Autodesk.REX.Common.REXContext ContextCore
        {
            get
            {
                return _ContextCore;
            }
        }

        protected virtual REX.API.IExtensionAPI APICore
        {
            get
            {
                return _APICore;
            }
        }
        
        // Public Properties (3) 
        
        public virtual T Module
        {
            get
            {
                if (null != ApplicationCore)
                {
                    // The as cast gives null when the extension is not a T, and so does default(T)
                    // below, because T is a reference type.
                    return ApplicationCore.GetExtension() as T;
                }

                return default(T);
            }
        }
        
        public virtual bool Created
        {
            get
            {
                return _Created;
            }
        }

        public virtual string ModuleName
        {
            get
            {
                return _ModuleName;
            }
        }
        #endregion
    }
}

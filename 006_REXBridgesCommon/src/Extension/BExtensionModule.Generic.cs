/*
 * Loads another extension by name and runs it without UI, under a context derived from the current
 * one. Create loads the instance, builds a new context from ThisContext and binds it to the
 * current extension's name. It then looks up the loaded extension's API, passes selection objects
 * when that API supports selection, sets REX_NoUI on the context and calls the extension's Create.
 * Created keeps the result. The protected properties walk from the loaded instance to its
 * application, and Module returns that application's extension typed as T.
 */
using System;
using System.Collections.Generic;
using REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.Utilities;
using REX.Common;
using REX.API;
using Autodesk.REX.Common;

namespace REX.Bridges.Common.Extension
{
    public class BExtensionModule<T> : BExtensionObject where T : REXExtension
    {
        #region Fields

        /// <summary>
        /// <seealso cref="ApplicationInstanceCore"/>
        /// </summary>
        private REXApplicationInstance _ApplicationInstanceCore;

        /// <summary>
        /// <seealso cref="ContextCore"/>
        /// </summary>
        private REXContext _ContextCore;

        /// <summary>
        /// <seealso cref="APICore"/>
        /// </summary>
        private IExtensionAPI _APICore;

        /// <summary>
        /// <seealso cref="Created"/>
        /// </summary>
        private bool _Created;

        #endregion // Fields

        #region Constructors (1)

        public BExtensionModule(BExtension extension)
            : base(extension)
        {
        }

        #endregion // Constructors

        #region Public Methods (2)

        public virtual bool Create(string extensionModuleName, params object[] selectionItems)
        {
            return Create(extensionModuleName, (IEnumerable<object>)selectionItems);
        }

        /// <summary>
        /// Any exception is caught and discarded, so a failure shows only as the return value.
        /// _Created is only ever set to true, so after one successful call, later calls return true
        /// even if they fail.
        /// </summary>
        public virtual bool Create(string extensionModuleName, IEnumerable<object> selectionItems)
        {
            try
            {
                _ApplicationInstanceCore = REXAccessibility.LoadStandardExtension(extensionModuleName);

                if (ApplicationInstanceCore != null)
                {
                    REXContext oldContext = ThisContext;
                    REXContext newContext = new REXContext();
                    REXContext.Set(ref newContext, ref oldContext, false);
                    _ContextCore = newContext;
                    REXController.SetRunContext(ref newContext, ThisContext.Extension.Name);
                    _APICore = REXController.QueryAPIObject(ApplicationInstanceCore.Extension) as IExtensionAPI;

                    if (APICore != null)
                    {
                        API.Interfaces.ISelection selection = APICore as API.Interfaces.ISelection;

                        if (selection != null)
                        {
                            // Copies the selection into a new list; a null selectionItems throws
                            // here and ends up in the catch below.
                            List<object> selectionList = new List<object>(selectionItems);
                            selection.Objects = selectionList;
                        }

                        // Set on the new context before Create runs, so the loaded extension sees
                        // it while it is being created.
                        ContextCore.Extension.References["REX_NoUI"] = true;

                        if (ApplicationInstanceCore.Extension.Create(ref newContext))
                        {
                            _Created = true;
                        }
                    }
                }
            }
            catch (Exception error)
            {
                error.ToString();
            }
            
            return _Created;
        }

        #endregion // Public Methods

        #region Public Properties (5)

        protected virtual REXApplicationInstance ApplicationInstanceCore
        {
            get
            {
                return _ApplicationInstanceCore;
            }
        }

        protected virtual BFoundationApplication FoundationApplicationCore
        {
            get
            {
                return ApplicationInstanceCore.Extension as BFoundationApplication;
            }
        }

        /// <summary>
        /// Before a successful load ApplicationInstanceCore is null and this throws
        /// NullReferenceException. It also throws when the extension is neither a REXApplication
        /// nor a BFoundationApplication.
        /// </summary>
        protected virtual REXApplication ApplicationCore
        {
            get
            {
                REXApplication application = ApplicationInstanceCore.Extension as REXApplication;

                if (application == null)
                {
                    application = FoundationApplicationCore.GetApplication();
                }

                return application;
            }
        }

        /// <summary>
        /// Null when the application's extension is not a T.
        /// </summary>
        public virtual T Module
        {
            get
            {
                return ApplicationCore.GetExtension() as T;
            }
        }

        protected virtual REXContext ContextCore
        {
            get
            {
                return _ContextCore;
            }
        }

        protected virtual IExtensionAPI APICore
        {
            get
            {
                return _APICore;
            }
        }

        public virtual bool Created
        {
            get
            {
                return _Created;
            }
        }

        #endregion  // Properties
    }
}

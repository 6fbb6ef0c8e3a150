/*
 * Base extension for a steel connection. It owns the connection data and one factory per host
 * context (SOLRADEX, Revit or Robot). Factories are created on demand by the abstract InitFactory
 * and cached by context. The current context comes from the host product type unless SetContext
 * fixes it. The public API members forward to the factory for the current context. SetContext and
 * Reset rebuild the data with defaults and reload the factory's databases.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using REX.API.Steel;

namespace REX.Common.Steel.Connections
{
    public abstract class ConnectionExtension<T_Data, T_Extension> : REXExtension, ISteelConnection
    {
        protected T_Data _Data;
        protected T_Data _DataBufor;
        /// <summary>
        /// At most one factory per context; created by GetFactory and never removed.
        /// </summary>
        protected Dictionary<ESteelConnectionContext, REXConnectionBaseFactory<T_Data, T_Extension>> Factories;
        /// <summary>
        /// UNSPECIFIED until GetCurrentContext resolves it from the host or SetContext assigns it.
        /// </summary>
        protected ESteelConnectionContext CurrentContext;
        private string SelectedLayout;
        private IContentConverter contentConverter;

        protected REXConnectionBaseFactory<T_Data, T_Extension> Factory_SOLRADEX
        {
            get
            {
                return GetFactory(ESteelConnectionContext.SOLRADEX);
            }
        }

        protected REXConnectionBaseFactory<T_Data, T_Extension> Factory_Revit
        {
            get
            {
                return GetFactory(ESteelConnectionContext.Revit);
            }
        }

        protected REXConnectionBaseFactory<T_Data, T_Extension> Factory_Robot
        {
            get
            {
                return GetFactory(ESteelConnectionContext.Robot);
            }
        }

        /// <summary>
        /// Resolves the context and returns its factory, creating it on first use. If InitFactory
        /// returns null, this is null and the forwarding members throw NullReferenceException.
        /// </summary>
        public REXConnectionBaseFactory<T_Data, T_Extension> CurrentFactory
        {
            get
            {
                return GetFactory(GetCurrentContext());
            }
        }

        public T_Data ThisData
        {
            set
            {
                _Data = value;
            }
            get
            {
                return _Data;
            }
        }

        public T_Data ThisDataBufor
        {
            set
            {
                _DataBufor = value;
            }
            get
            {
                return _DataBufor;
            }
        }

        public IContentConverter ContentConverter
        {
            get
            {
                return contentConverter;
            }
        }

        public ConnectionExtension(REXApplication App)
            : base(App)
        {
            Factories = new Dictionary<ESteelConnectionContext, REXConnectionBaseFactory<T_Data, T_Extension>>();
            CurrentContext = ESteelConnectionContext.UNSPECIFIED;
            SelectedLayout = "";
            
        }

        public abstract REXConnectionBaseFactory<T_Data, T_Extension> InitFactory(ESteelConnectionContext context);

        public abstract T_Data CreateEmptyData();

        /// <summary>
        /// Data is created after the base initialization, so it exists before any factory reads
        /// ThisData.
        /// </summary>
        public override bool OnInitialize()
        {
            base.OnInitialize();
            _Data = CreateEmptyData();
            return true;
        }

        public override object Command(ref REXCommand CommandStruct)
        {
            return base.Command(ref CommandStruct);
        }

        /// <summary>
        /// A null result from InitFactory is not cached, so InitFactory is called again on every
        /// later request for that context.
        /// </summary>
        protected REXConnectionBaseFactory<T_Data, T_Extension> GetFactory(ESteelConnectionContext context)
        {
            if (Factories.ContainsKey(context))
                return Factories[context];
            REXConnectionBaseFactory<T_Data, T_Extension> res = InitFactory(context);
            if (res != null)
            {
                Factories.Add(context, res);
                return res;
            }
            return null;
        }

        public ESteelConnectionContext GetCurrentContext()
        {
            // Resolved once from the host product type. For a product type not listed below it
            // stays UNSPECIFIED and is looked up again on every call.
            if (CurrentContext == ESteelConnectionContext.UNSPECIFIED)
            {
                switch (ThisApplication.Context2.Product.Type)
                {
                    case REXInterfaceType.REX_IF_SOLRADEX:
                        {
                            CurrentContext = ESteelConnectionContext.SOLRADEX;
                            break;
                        }
                    case REXInterfaceType.REX_IF_REVIT:
                        {
                            CurrentContext = ESteelConnectionContext.Revit;
                            break;
                        }
                    case REXInterfaceType.REX_IF_ROBOT:
                        {
                            CurrentContext = ESteelConnectionContext.Robot;
                            break;
                        }
                }
            }
            return CurrentContext;
        }

        protected void InitFactory()
        {
            GetFactory(GetCurrentContext());
        }

        /// <summary>
        /// Always replaces the data object. Defaults are applied only when the new object is an
        /// REXData and setDefaults is true.
        /// </summary>
        protected void InitData(bool setDefaults)
        {
            _Data = CreateEmptyData();
            if (_Data is REXData)
            {
                REXData data = _Data as REXData;
                if (setDefaults)
                    data.SetDefaults();
            }
        }

        public JointCodeNumber CodeNumber
        {
            get
            {
                return CurrentFactory.GetCodeNumber();
            }
        }

        /// <summary>
        /// Builds a new API wrapper on each call; every wrapper forwards to this same extension.
        /// </summary>
        public override object GetAPI()
        {
            return new ConnectionExtensionAPI<T_Data, T_Extension>(this);
        }

        /// <summary>
        /// The cast goes through object. A T_Data that is not an REXData throws
        /// InvalidCastException here, and every factory reads its ThisData through this method.
        /// </summary>
        public override REXData GetData()
        {
            return (REXData)(object)_Data;
        }

        public override void OnRun()
        {
            base.OnRun();
        }

        #region API Members
        public object Execute()
        {
            return CurrentFactory.Execute();
        }

        public bool CreateConnectionOnSelection()
        {
            return CurrentFactory.CreateConnectionOnSelection();
        }

        public object[] GetConnectionElements()
        {
            return CurrentFactory.GetConnectionElements();
        }


        public object GetConnectionData()
        {
            return CurrentFactory.GetConnectionData();
        }

        public bool ReadConnectionFromSelection()
        {
            return CurrentFactory.ReadConnectionFromSelection();
        }

        public void SetApplication(object app)
        {
            CurrentFactory.SetApplication(app);
        }

        /// <summary>
        /// The order is required: the factory for the new context is created, then fresh default
        /// data, then LoadDB. The Revit factory's LoadDB writes its databases into that fresh data.
        /// </summary>
        public void SetContext(ESteelConnectionContext context)
        {
            CurrentContext = context;
            InitFactory();
            InitData(true);
            CurrentFactory.LoadDB();
        }

        /// <summary>
        /// The factory's bool result is discarded here.
        /// </summary>
        public void SetConnectionData(object data)
        {
            CurrentFactory.SetConnectionData(data);
        }

        public void SetSelection(object[] selection, bool elements)
        {
            CurrentFactory.SetSelection(selection, elements);
        }

        /// <summary>
        /// The connection is reset before the data is recreated, and databases are loaded into the
        /// new data last, as in SetContext.
        /// </summary>
        public void Reset()
        {
            CurrentFactory.Reset();
            InitData(true);
            CurrentFactory.LoadDB();
        }

        public void RemoveConnection()
        {
            CurrentFactory.RemoveConnection();
        }

        /// <summary>
        /// Only stores the converter; it is exposed through ContentConverter.
        /// </summary>
        public void SetContentConverter(REX.API.Steel.IContentConverter converter)
        {
            contentConverter = converter;
        }

        public void LoadDB(EContentType type, string dbName)
        {
            CurrentFactory.LoadDB(type, dbName);
        }
        public void ClearDB(EContentType type)
        {
            CurrentFactory.ClearDB(type);
        }

	#endregion
    }
}

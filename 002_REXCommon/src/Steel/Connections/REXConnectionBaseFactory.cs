/*
 * Abstract base for the per-host connection factories. It reads the connection data and the main
 * extension through the extension object it was created with. The connection operations are
 * abstract. The remaining extension callbacks default to doing nothing, returning true or
 * returning null.
 */
using System;
using Autodesk.REX.Common;
using REX.Common.Geometry;
using REX.API.Steel;

namespace REX.Common.Steel.Connections
{
    public abstract class REXConnectionBaseFactory<T_Data, T_Extension> : REXExtensionObject, IREXExtension2, IREXExtension
    {
        /// <summary>
        /// Asks the extension for its data on every read, so it follows the extension when InitData
        /// replaces the data object. The cast goes through object.
        /// </summary>
        public T_Data ThisData
        {
            get
            {
                return (T_Data)(object)ThisExtension.GetData();
            }
        }

        /// <summary>
        /// Casts the owning extension to T_Extension through object; it throws InvalidCastException
        /// if the extension is not of that type.
        /// </summary>
        public T_Extension ThisMainExtension
        {
            get
            {
                return (T_Extension)(object)ThisExtension;
            }
        }

        public REXConnectionBaseFactory(REXExtension Ext) : base(Ext)
        {
        }

        #region mandatory_members

        public abstract void OnCreate();

        public abstract void OnRun();

        public abstract object GetConnectionData();

        public abstract bool SetConnectionData(object data);

        public abstract void SetApplication(object app);

        public abstract void SetSelection(object[] selection, bool elements);

        public abstract object Execute();

        public abstract bool CreateConnectionOnSelection();

        public abstract bool ReadConnectionFromSelection();

        public abstract object[] GetConnectionElements();

        public abstract void Reset();

        public abstract void RemoveConnection();
        #endregion

        #region virtual_abstract

        public virtual void OnSetDialogs()
        {
        }

        public virtual object Query(string query, params object[] args)
        {
            return null;
        }

        public virtual void OnCreateDialogs()
        {
        }

        public virtual void OnCreateLayout()
        {
        }

        /// <summary>
        /// The default reports through implemented = false that the factory did not handle
        /// clearing.
        /// </summary>
        public virtual bool OnClear(out bool implemented)
        {
            implemented = false;
            return true;
        }

        public virtual void OnSetData()
        {
        }

        /// <summary>
        /// Read by the extension's CodeNumber property; factories that do not override report
        /// UNKNOWN.
        /// </summary>
        public virtual JointCodeNumber GetCodeNumber()
        {
            return JointCodeNumber.UNKNOWN;
        }

        public virtual void LocateDialog(bool save)
        {

        }
        /// <summary>
        /// Default no-op database hooks; the Revit factory overrides them to work through its Revit
        /// data.
        /// </summary>
        public virtual void LoadDB(REX.API.Steel.EContentType type, string dbName)
        {

        }
        public virtual void LoadDB()
        {

        }
        public virtual void ClearDB(REX.API.Steel.EContentType type)
        {

        }

        /// <summary>
        /// An exact, case-sensitive comparison of the run context string with "APIInterface".
        /// </summary>
        protected bool IsAPIContext()
        {
            if (ThisExtension.ExtensionContext.Control.RunContext == "APIInterface")
                return true;
            return false;
        }

        #endregion 

        #region event_members
        public virtual bool OnCanActivateLayout(REXLayoutItem LItem)
        {
            return true;
        }

        public virtual string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return "";
        }

        public virtual void OnRegionalSettingsChanged()
        {
        }

        public virtual void OnActivateLayout(REXLayoutItem LItem, bool Activate)
        {
        }

        public virtual bool OnCanClose(REXCanCloseType Type)
        {
            return true;
        }

        public virtual bool OnCanClose()
        {
            return true;
        }

        public virtual bool OnCanRun()
        {
            return true;
        }

        public virtual void OnClose()
        {
        }

        public virtual object OnCommand(ref REXCommand CommandStruct)
        {
            return null;
        }

        public virtual bool OnDataLoad()
        {
            return true;
        }

        public virtual void OnDataLoaded(bool Result)
        {
        }

        public virtual bool OnDataSave()
        {
            return true;
        }

        public virtual void OnDataSaved(bool Result)
        {
        }

        public virtual void OnErrorSelected(REXErrorsEventArgs e)
        {
        }

        public virtual object OnEvent(ref REXEvent EventStruct)
        {
            return null;
        }

        /// <summary>
        /// Returns the requested name unchanged as its text.
        /// </summary>
        public virtual string OnGetText(string Name)
        {
            return Name;
        }

        public virtual bool OnInitialize()
        {
            return true;
        }

        public virtual bool OnLoadTemplate()
        {
            return true;
        }

        public virtual void OnPreferencesChanged()
        {
        }

        public virtual bool OnSaveTemplate()
        {
            return true;
        }

        public virtual void OnShowResults()
        {
        }

        public virtual void OnUpdateDialogs()
        {
        }
        #endregion  
    }
}

/*
 * Keeps each element's extension values in an in-memory table that belongs to the program's
 * current project object, so every open project has its own table. Element ids pass through
 * unchanged, element 0 stands for the project, and every selection query returns an empty result.
 * Setup binds the application, and until it runs, all instances share one fallback table. Load,
 * save and check are forwarded to the extension's System, and they return false unless
 * Setup(REXExtension) has run.
 */
using System;
using System.Collections.Generic;
using REX.Common.Parameters;

namespace REX.Common.Robot.Parameters
{
    /// <summary>
    /// Stores an extension's data on elements of the analysis program, by the element's unique id.
    /// The values are kept by the engine for the project open in the program (the program's own
    /// element storage is not reached through its interface here); element 0 is the project.
    /// </summary>
    public class REXParameters : REXParametersControl2<RobotOM.RobotApplication, int>
    {
        /// <summary>
        /// ConditionalWeakTable matches keys by reference and drops an entry once its key object is
        /// collected, so a project's values last only as long as that project object.
        /// </summary>
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<object, Dictionary<int, Dictionary<REXParameter.ParameterType, string>>> stores =
            new System.Runtime.CompilerServices.ConditionalWeakTable<object, Dictionary<int, Dictionary<REXParameter.ParameterType, string>>>();

        private Dictionary<int, Dictionary<REXParameter.ParameterType, string>> store
        {
            // With no application, the table object itself is the key, so every unbound instance
            // uses the same dictionary. Otherwise AppRef.Project is read on each access, so a
            // different project object gets a new, empty table.
            get { return stores.GetOrCreateValue(AppRef == null ? (object)stores : AppRef.Project); }
        }

        /// <summary>
        /// Only Setup(REXExtension) sets this field; the On* overrides return false while it is
        /// null.
        /// </summary>
        protected REXExtension ThisExtension;

        public REXParameters()
        {
        }

        public virtual bool Setup(REXExtension Ext)
        {
            ThisExtension = Ext;
            // The application is cast with "as", so an object that is not a RobotApplication
            // leaves AppRef null and the shared fallback table in use; a null Ext passes two
            // nulls.
            return Setup(Ext == null ? null : Ext.Robot.RobotApplication as RobotOM.RobotApplication, Ext == null ? null : new DelegateGetExtensionName(Ext.OnGetExtensionName));
        }

        public override bool Setup(RobotOM.RobotApplication App, DelegateGetExtensionName GetExtensionName)
        {
            AppRef = App;
            this.GetExtensionName = GetExtensionName;
            return true;
        }

        public virtual void Cleanup()
        {
            // After Cleanup, reads and writes go to the shared fallback table, while the project's
            // values stay under the project object's key.
            AppRef = null;
        }

        public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return ThisExtension != null && ThisExtension.System.LoadFromStringEx(ref Strings, OperationType, DataModeSet);
        }

        public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return ThisExtension != null && ThisExtension.System.SaveToStringEx(ref Strings, OperationType, DataModeSet);
        }

        public override bool OnCheckExtensionModuleData(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return ThisExtension != null && ThisExtension.System.CheckExtensionModuleDataEx(ref Strings, OperationType, DataModeSet);
        }

        public override bool Exists(RobotOM.RobotApplication App)
        {
            // The App argument is not used: the result is true once any value has been set on
            // element 0 of the current store.
            return store.ContainsKey(0);
        }

        public override bool Valid()
        {
            return true;
        }

        public override bool ValidParameter(int Element, REXParameter.ParameterType ParameterType)
        {
            // Any non-negative id is accepted, including one that holds no values yet.
            return Element >= 0;
        }

        public override int GetProjectElement()
        {
            return 0;
        }

        /// <summary>
        /// Ids and elements are the same int, so both mappings return their argument.
        /// </summary>
        public override int GetElement(int Id)
        {
            return Id;
        }

        public override int GetElementId(int Element)
        {
            return Element;
        }

        public override bool Multiselection()
        {
            return false;
        }

        public override bool Multiselection(bool HostsOnly)
        {
            return false;
        }

        /// <summary>
        /// There is never a selection, which matches the empty results of the selection methods
        /// below.
        /// </summary>
        public override bool NoSelection()
        {
            return true;
        }

        public override string GetExtensionIdFromSelection()
        {
            return "";
        }

        public override string GetExtensionIdFromSelection(ref int HostElementRet)
        {
            return "";
        }

        public override string GetExtensionIdFromElement(int Element, ref int HostElementRet)
        {
            return GetExtensionIdFromElement(Element, ref HostElementRet, false);
        }

        /// <summary>
        /// The name of the extension whose data the element holds, or "".
        /// </summary>
        public override string GetExtensionIdFromElement(int Element, ref int HostElementRet, bool RecognizeHost)
        {
            // The element is reported as its own host, and RecognizeHost has no effect.
            HostElementRet = Element;
            return GetValue(Element, REXParameter.ParameterType.Extension);
        }

        public override string[] GetExtensionsIdFromSelection()
        {
            return new string[0];
        }

        public override List<string> GetExtensionsListIdFromSelection(ref List<int> HostElementsRet)
        {
            HostElementsRet = new List<int>();
            return new List<string>();
        }

        public override List<string> GetExtensionsIdFromElement(int Element, ref List<int> HostElementsRet)
        {
            return GetExtensionsIdFromElement(Element, ref HostElementsRet, false);
        }

        public override List<string> GetExtensionsIdFromElement(int Element, ref List<int> HostElementsRet, bool RecognizeHost)
        {
            List<string> ids = new List<string>();
            HostElementsRet = new List<int>();
            // An element holds at most one extension name, and an empty value counts as none.
            string id = GetValue(Element, REXParameter.ParameterType.Extension);
            if (!string.IsNullOrEmpty(id))
            {
                ids.Add(id);
                HostElementsRet.Add(Element);
            }
            return ids;
        }

        public override bool SetValue(int Element, REXParameter.ParameterType Type, ref string Value)
        {
            // The lock is taken on the dictionary for the current key, so writers to the same
            // project run one at a time.
            lock (store)
            {
                Dictionary<REXParameter.ParameterType, string> values;
                if (!store.TryGetValue(Element, out values))
                {
                    values = new Dictionary<REXParameter.ParameterType, string>();
                    store[Element] = values;
                }
                // A null value is stored as "", so SetValue(5, Extension, null) followed by
                // GetValue(5, Extension) returns "", the same as a value never set.
                values[Type] = Value ?? "";
            }
            return true;
        }

        public override string GetValue(int Element, REXParameter.ParameterType Type)
        {
            lock (store)
            {
                Dictionary<REXParameter.ParameterType, string> values;
                string value;
                if (store.TryGetValue(Element, out values) && values.TryGetValue(Type, out value))
                    return value;
            }
            // An unknown element or parameter type yields "" rather than null.
            return "";
        }
    }

    /// <summary>
    /// Holds the parameter set of one extension.
    /// </summary>
    public class REXParametersProxy
    {
        /// <summary>
        /// Each proxy owns its own instance, which is not set up here, so until Setup is called it
        /// reads and writes the shared fallback table.
        /// </summary>
        private readonly REXParameters parameters = new REXParameters();

        public REXParameters Parameters
        {
            get { return parameters; }
        }
    }
}

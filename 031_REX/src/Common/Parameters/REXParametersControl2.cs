using System;
using System.Collections.Generic;

namespace REX.Common.Parameters
{
    /// <summary>
    /// Stores an extension's data on host elements through the text parameters of
    /// REXAbstractParameters: the extension name in Extension, the element id in Id and the data
    /// strings in Data..Data4, then Buffer..Buffer9. Derived classes supply the host side and the
    /// string conversion (OnSaveToString, OnLoadFromString).
    /// </summary>
    public abstract class REXParametersControl2<TApplication, TElement> : REXAbstractParameters<TApplication, TElement>
    {
        /// <summary>The host application given to Setup.</summary>
        protected TApplication AppRef;

        /// <summary>Gives the name of the extension whose data is stored.</summary>
        protected DelegateGetExtensionName GetExtensionName;

        private static readonly REXParameter.ParameterType[] dataSlots =
        {
            REXParameter.ParameterType.Data, REXParameter.ParameterType.Data1, REXParameter.ParameterType.Data2,
            REXParameter.ParameterType.Data3, REXParameter.ParameterType.Data4,
            REXParameter.ParameterType.Buffer, REXParameter.ParameterType.Buffer1, REXParameter.ParameterType.Buffer2,
            REXParameter.ParameterType.Buffer3, REXParameter.ParameterType.Buffer4, REXParameter.ParameterType.Buffer5,
            REXParameter.ParameterType.Buffer6, REXParameter.ParameterType.Buffer7, REXParameter.ParameterType.Buffer8,
            REXParameter.ParameterType.Buffer9,
        };

        /// <summary>Version of the parameter set that SaveParametersVersion records on the project.</summary>
        public const string ParametersVersion = "2";

        /// <summary>The parameter definitions in use: the current set or the compatible (older) one.</summary>
        protected List<REXParameter> Parameters;
        protected List<REXParameter> ParametersCurrent;
        protected List<REXParameter> ParametersCompatible;

        /// <summary>
        /// Values of the parameters of elements (by element id) kept while the parameters are
        /// rebound, to be written back afterwards.
        /// </summary>
        protected Dictionary<int, Dictionary<REXParameter.ParameterType, string>> UpdateParametersCache;

        protected REXParametersControl2()
        {
            ParametersCurrent = CreateParameters();
            ParametersCompatible = CreateParameters();
            Parameters = ParametersCurrent;
        }

        private static List<REXParameter> CreateParameters()
        {
            List<REXParameter> parameters = new List<REXParameter>();
            foreach (REXParameter.ParameterType type in Enum.GetValues(typeof(REXParameter.ParameterType)))
                parameters.Add(new REXParameter(type));
            return parameters;
        }

        /// <summary>
        /// Switches between the current parameter set and the compatible one.
        /// </summary>
        protected void UseParameters(bool Current)
        {
            Parameters = Current ? ParametersCurrent : ParametersCompatible;
        }

        /// <summary>
        /// Id of the parameter of a type in the set in use (empty until bound).
        /// </summary>
        protected Guid ParameterId(REXParameter.ParameterType Type)
        {
            foreach (REXParameter parameter in Parameters)
            {
                if (parameter.Type == Type)
                    return parameter.Id;
            }
            return Guid.Empty;
        }

        /// <summary>
        /// Name of the host parameter that holds a REX parameter.
        /// </summary>
        protected string GetParameterName(string Name)
        {
            return "REX" + Name;
        }

        /// <summary>
        /// Whether the parameter version recorded on the project is older than the current one.
        /// </summary>
        protected bool MustUpdate()
        {
            TElement project = GetProjectElement();
            if (project == null || !ValidParameter(project, REXParameter.ParameterType.Tag))
                return true;
            return GetValue(project, REXParameter.ParameterType.Tag) != ParametersVersion;
        }

        /// <summary>
        /// Records the current parameter version on the project.
        /// </summary>
        protected bool SaveParametersVersion()
        {
            TElement project = GetProjectElement();
            if (project == null || !ValidParameter(project, REXParameter.ParameterType.Tag))
                return false;
            string version = ParametersVersion;
            return SetValue(project, REXParameter.ParameterType.Tag, ref version);
        }

        /// <summary>
        /// The extension modules listed on the element (its Extensions parameter).
        /// </summary>
        protected List<REXExtensionModule> GetExtensions(TElement Element)
        {
            if (Element == null || !ValidParameter(Element, REXParameter.ParameterType.Extensions))
                return new List<REXExtensionModule>();
            return REXExtensionModule.GetExtensions(GetValue(Element, REXParameter.ParameterType.Extensions));
        }

        /// <summary>
        /// Ids of the extensions whose data the selection holds; HostElementRet gets the first host.
        /// </summary>
        public virtual string[] GetExtensionsIdFromSelection(ref TElement HostElementRet)
        {
            List<TElement> hosts = new List<TElement>();
            List<string> ids = GetExtensionsListIdFromSelection(ref hosts);
            HostElementRet = hosts != null && hosts.Count > 0 ? hosts[0] : default(TElement);
            return ids == null ? new string[0] : ids.ToArray();
        }

        #region Conversion, supplied by derived classes

        public virtual bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return OnLoadFromString(ref Strings, OperationType);
        }

        public virtual bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return OnSaveToString(ref Strings, OperationType);
        }

        public virtual bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType)
        {
            return false;
        }

        public virtual bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType)
        {
            return false;
        }

        /// <summary>
        /// Whether stored data belongs to the extension module; the base accepts all.
        /// </summary>
        public virtual bool OnCheckExtensionModuleData(ref string[] Strings, REXSystem.DataOperationType OperationType)
        {
            return true;
        }

        public virtual bool OnCheckExtensionModuleData(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return OnCheckExtensionModuleData(ref Strings, OperationType);
        }

        #endregion

        protected string ExtensionName
        {
            get
            {
                if (GetExtensionName == null)
                    return "";
                return GetExtensionName(REXExtensionNameContext.DataSerialization) ?? "";
            }
        }

        /// <summary>
        /// The data strings stored on the element, in slot order, up to the first empty slot.
        /// </summary>
        protected virtual string[] ReadStrings(TElement Element)
        {
            List<string> strings = new List<string>();
            foreach (REXParameter.ParameterType slot in dataSlots)
            {
                if (!ValidParameter(Element, slot))
                    break;
                string value = GetValue(Element, slot);
                if (string.IsNullOrEmpty(value))
                    break;
                strings.Add(value);
            }
            return strings.ToArray();
        }

        /// <summary>
        /// Writes the strings into the slots and empties the remaining ones. Fails when there are
        /// more strings than slots or a slot cannot be written.
        /// </summary>
        protected virtual bool WriteStrings(TElement Element, string[] Strings)
        {
            if (Strings == null)
                Strings = new string[0];
            if (Strings.Length > dataSlots.Length)
                return false;
            bool result = true;
            for (int i = 0; i < dataSlots.Length; i++)
            {
                if (!ValidParameter(Element, dataSlots[i]))
                {
                    if (i < Strings.Length)
                        return false;
                    break;
                }
                string value = i < Strings.Length ? Strings[i] ?? "" : "";
                result &= SetValue(Element, dataSlots[i], ref value);
            }
            return result;
        }

        #region Saving and loading on hosts

        public virtual bool SaveToHost(TElement Element)
        {
            return SaveToHost(Element, REXSystem.DataOperationType.All);
        }

        public virtual bool SaveToHost(TElement Element, REXSystem.DataOperationType OperationType)
        {
            return SaveToHost(Element, OperationType, true);
        }

        /// <summary>
        /// Saves the extension's data on the element. With SetId the element's id is stored with
        /// it, so that a copy of the element (another id) is recognised as copied. The data of the
        /// other extensions on the element stays: each has its slots in the module list.
        /// </summary>
        public virtual bool SaveToHost(TElement Element, REXSystem.DataOperationType OperationType, bool SetId)
        {
            if (Element == null || !ValidParameter(Element, REXParameter.ParameterType.Extension))
                return false;
            string[] strings = new string[0];
            if (!OnSaveToString(ref strings, OperationType, REXExtensionData.DataMode.ModeProject))
                return false;
            string name = ExtensionName;
            List<string> slots = new List<string>();
            List<REXExtensionModule> modules = new List<REXExtensionModule>();
            if (ValidParameter(Element, REXParameter.ParameterType.Extensions))
            {
                string[] stored = ReadStrings(Element);
                foreach (REXExtensionModule module in GetExtensions(Element))
                {
                    if (string.Equals(module.Name, name, StringComparison.OrdinalIgnoreCase) || module.Start < 0 || module.Start + module.Size > stored.Length)
                        continue;
                    slots.AddRange(new ArraySegment<string>(stored, module.Start, module.Size));
                    module.Start = slots.Count - module.Size;
                    modules.Add(module);
                }
            }
            // The module list: name, first data slot, number of slots and element id.
            REXExtensionModule saved = new REXExtensionModule();
            saved.Name = name;
            saved.Start = slots.Count;
            saved.Size = strings.Length;
            saved.Id = GetElementId(Element);
            modules.Add(saved);
            slots.AddRange(strings);
            bool result = SetValue(Element, REXParameter.ParameterType.Extension, ref name);
            if (ValidParameter(Element, REXParameter.ParameterType.Extensions))
            {
                string list = REXExtensionModule.BuildExtensions(ref modules);
                result &= SetValue(Element, REXParameter.ParameterType.Extensions, ref list);
            }
            if (SetId && ValidParameter(Element, REXParameter.ParameterType.Id))
            {
                string id = GetElementId(Element).ToString();
                result &= SetValue(Element, REXParameter.ParameterType.Id, ref id);
            }
            return result && WriteStrings(Element, slots.ToArray());
        }

        public virtual bool LoadFromHost(TElement Element)
        {
            return LoadFromHost(Element, REXSystem.DataOperationType.All);
        }

        /// <summary>
        /// Loads the extension's data from the element when the element holds data of this
        /// extension.
        /// </summary>
        public virtual bool LoadFromHost(TElement Element, REXSystem.DataOperationType OperationType)
        {
            if (Element == null || !IsExtensionsData(Element))
                return false;
            string[] strings = ReadStrings(Element);
            foreach (REXExtensionModule module in GetExtensions(Element))
            {
                if (string.Equals(module.Name, ExtensionName, StringComparison.OrdinalIgnoreCase) && module.Start >= 0 && module.Start + module.Size <= strings.Length)
                {
                    strings = new List<string>(new ArraySegment<string>(strings, module.Start, module.Size)).ToArray();
                    break;
                }
            }
            if (strings.Length == 0)
                return false;
            return OnLoadFromString(ref strings, OperationType, REXExtensionData.DataMode.ModeProject);
        }

        /// <summary>
        /// Removes the extension's data from the element.
        /// </summary>
        public virtual bool RemoveFromHost(TElement Element)
        {
            if (Element == null || !IsExtensionsData(Element))
                return false;
            return ClearHost(Element);
        }

        /// <summary>
        /// Empties the extension parameters of the element, whichever extension they belong to.
        /// </summary>
        public virtual bool ClearHost(TElement Element)
        {
            if (Element == null)
                return false;
            string empty = "";
            bool result = true;
            if (ValidParameter(Element, REXParameter.ParameterType.Extension))
                result &= SetValue(Element, REXParameter.ParameterType.Extension, ref empty);
            if (ValidParameter(Element, REXParameter.ParameterType.Id))
                result &= SetValue(Element, REXParameter.ParameterType.Id, ref empty);
            if (ValidParameter(Element, REXParameter.ParameterType.Extensions))
                result &= SetValue(Element, REXParameter.ParameterType.Extensions, ref empty);
            return result & WriteStrings(Element, new string[0]);
        }

        public virtual bool SaveToProject(REXSystem.DataOperationType OperationType)
        {
            return SaveToHost(GetProjectElement(), OperationType, false);
        }

        public virtual bool LoadFromProject(REXSystem.DataOperationType OperationType)
        {
            return LoadFromHost(GetProjectElement(), OperationType);
        }

        /// <summary>
        /// The element id stored with the data, or -1.
        /// </summary>
        public virtual int GetHostId(TElement Element)
        {
            if (Element == null || !ValidParameter(Element, REXParameter.ParameterType.Id))
                return -1;
            int id;
            return int.TryParse(GetValue(Element, REXParameter.ParameterType.Id), out id) ? id : -1;
        }

        /// <summary>
        /// Stores the id of the host element with the element's data.
        /// </summary>
        public virtual bool SetHostId(TElement Element, TElement Host)
        {
            if (Element == null || Host == null || !ValidParameter(Element, REXParameter.ParameterType.Id))
                return false;
            string id = GetElementId(Host).ToString();
            return SetValue(Element, REXParameter.ParameterType.Id, ref id);
        }

        /// <summary>
        /// Whether the element holds data of this extension.
        /// </summary>
        public override bool IsExtensionsData(TElement Element)
        {
            if (Element == null || !ValidParameter(Element, REXParameter.ParameterType.Extension))
                return false;
            string name = GetValue(Element, REXParameter.ParameterType.Extension);
            if (!string.IsNullOrEmpty(name) && string.Equals(name, ExtensionName, StringComparison.OrdinalIgnoreCase))
                return true;
            return GetExtensions(Element).Exists(module => string.Equals(module.Name, ExtensionName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Missing: the element cannot hold data; Deleted: no element; Other: data of another
        /// extension, or none; Copied: data saved on another element (its id differs); Ok: data of
        /// this extension saved on this element.
        /// </summary>
        public virtual REXParameter.ParameterState State(TElement Element, bool RecognizeHost)
        {
            if (RecognizeHost && Element != null)
            {
                TElement host = default(TElement);
                GetExtensionIdFromElement(Element, ref host, true);
                if (host != null)
                    Element = host;
            }
            return State(Element);
        }

        public virtual REXParameter.ParameterState State(TElement Element)
        {
            if (Element == null)
                return REXParameter.ParameterState.Deleted;
            if (!ValidParameter(Element, REXParameter.ParameterType.Extension))
                return REXParameter.ParameterState.Missing;
            if (!IsExtensionsData(Element))
                return REXParameter.ParameterState.Other;
            int hostId = GetHostId(Element);
            if (hostId != -1 && hostId != GetElementId(Element))
                return REXParameter.ParameterState.Copied;
            return REXParameter.ParameterState.Ok;
        }

        #endregion
    }
}

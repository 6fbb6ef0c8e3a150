/*
 * Binds a group of shared parameters, read from a parameter definition file, to categories of the
 * active Revit document, and reads and writes their string values on elements. Setup points the
 * application's SharedParametersFilename at a REX file, loads parameter GUIDs for two parameter
 * sets (UseParameters(true), then false), and then binds or removes the group's definitions
 * through the document's BindingMap. EndSetup then puts back the file name the user had. Extension
 * ids are read from an element or from its host (the host of a rebar or an opening), trying both
 * parameter sets. A record of generated elements, an integer id mapped to a UniqueId, is
 * serialized into the Group parameter of the project information element, and the record can be
 * loaded, merged, pruned or used to delete elements.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;

using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using REX.Common.Parameters;
using RexConfiguration;
using Logging;

namespace REX.Common.Revit.Parameters
{
    public class REXBaseParameters : REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>
    {
        /// <summary>
        /// Created lazily from RevitApp by Setup or Valid. The selection-based methods read it
        /// without a null check, so one of those must have run first.
        /// </summary>
        private Autodesk.Revit.UI.UIApplication m_uiApp = null;
        /// <summary>
        /// Raised once per call of the public three-argument Setup, with a new empty list.
        /// Categories the handler adds are bound too.
        /// </summary>
        public delegate void QueryCategoriesEventHandler(List<Autodesk.Revit.DB.BuiltInCategory> ListCategory);
        public event QueryCategoriesEventHandler QueryCategories;

        /// <summary>
        /// Set only by the protected Setup. Valid, and through it ActiveDocument, report nothing
        /// until it is set.
        /// </summary>
        protected Autodesk.Revit.ApplicationServices.Application RevitApp = null;
        /// <summary>
        /// Backing field of REXParametersFile; the constructor sets it to empty.
        /// </summary>
        private string m_szParamFile = "";
        /// <summary>
        /// The user's SharedParametersFilename, captured at the start of Setup so that
        /// ResetParamFile can restore it. It is set back to null once restored.
        /// </summary>
        private string m_szSavedParamFile = null;
        /// <summary>
        /// Built by GetParamName from the product key, for example key "K" gives "REXParams.K.txt".
        /// GetParamFilePath uses it when the active set is not ParametersCurrent.
        /// </summary>
        private string m_szRexParamFile = null;
        /// <summary>
        /// Same naming built from the service name. GetParamFilePath uses it when Parameters ==
        /// ParametersCurrent.
        /// </summary>
        private string m_szRexParamFileComp = null;
        /// <summary>
        /// Replaced on every call of the public three-argument Setup. GetElements uses it as the
        /// category filter, so values can only be cached or dumped for these categories.
        /// </summary>
        private List<Autodesk.Revit.DB.BuiltInCategory> m_listCategory = null;

        public REXBaseParameters()
            : base()
        {
            m_szRexParamFile = GetParamName(RexConstants.GetProductKey());
            m_szRexParamFileComp = GetParamName(RexConstants.GetServiceName());
            m_szParamFile = "";
        }

        /// <summary>
        /// Uses the four-argument Setup with no category list and Check true. It returns true only
        /// when both parameter files open with their group and the project information element
        /// already carries the Parameters-type parameter. Nothing is bound.
        /// </summary>
        public override bool Exists(Autodesk.Revit.ApplicationServices.Application RevitApp)
        {
            return Setup(RevitApp, null, null, true);
        }

        /// <summary>
        /// Same as the three-argument Setup with Remove false, so it binds or updates and never
        /// removes.
        /// </summary>
        public override bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, DelegateGetExtensionName GetExtensionName)
        {
            return Setup(RevitApp, GetExtensionName, false);
        }

        /// <summary>
        /// Builds the fixed category list for binding and for GetElements. Duplicate entries are
        /// harmless, because GetCategorySet matches each document category once. A QueryCategories
        /// handler is raised with its own new list, whose categories are added to m_listCategory.
        /// </summary>
        public bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, DelegateGetExtensionName GetExtensionName,
                            bool Remove)
        {
            // Must exist before the inner Setup, because ActiveDocument reaches the document
            // through this object.
            if (m_uiApp == null)
                m_uiApp = new Autodesk.Revit.UI.UIApplication(RevitApp);

            // Entries written as integer casts are matched by category id in GetCategorySet
            // exactly like the named ones. Document categories that are absent or that disallow
            // bound parameters are skipped there.
            Autodesk.Revit.DB.BuiltInCategory[] aComponents ={(BuiltInCategory)(-2003101),
			BuiltInCategory.OST_Columns,
			(BuiltInCategory)(-2001331),
			BuiltInCategory.OST_Walls,
			BuiltInCategory.OST_Floors,
			BuiltInCategory.OST_StructuralFoundation,
			BuiltInCategory.OST_StructuralColumns,
			BuiltInCategory.OST_StructuralFraming,
			BuiltInCategory.OST_StructuralTruss,
			BuiltInCategory.OST_StructuralStiffener,
			(BuiltInCategory)(-2009030),
			(BuiltInCategory)(-2000220),
			BuiltInCategory.OST_Lines,
			(BuiltInCategory)(-2000898),
			(BuiltInCategory)(-2000300),
			BuiltInCategory.OST_Mass,
			BuiltInCategory.OST_Casework,
			BuiltInCategory.OST_Ceilings,
			BuiltInCategory.OST_CommunicationDevices,
			BuiltInCategory.OST_CurtainWallPanels,
			BuiltInCategory.OST_DataDevices,
			BuiltInCategory.OST_DetailComponents,
			BuiltInCategory.OST_Doors,
			BuiltInCategory.OST_DuctAccessory,
			BuiltInCategory.OST_DuctFitting,
			BuiltInCategory.OST_ElectricalEquipment,
			BuiltInCategory.OST_ElectricalFixtures,
			BuiltInCategory.OST_FireAlarmDevices,
			BuiltInCategory.OST_Floors,
			BuiltInCategory.OST_Furniture,
			BuiltInCategory.OST_GenericModel,
			BuiltInCategory.OST_LightingDevices,
			BuiltInCategory.OST_LightingFixtures,
			(BuiltInCategory)(-2005022),
			BuiltInCategory.OST_MechanicalEquipment,
			BuiltInCategory.OST_NurseCallDevices,
			BuiltInCategory.OST_Parking,
			BuiltInCategory.OST_PipeAccessory,
			BuiltInCategory.OST_PipeFitting,
			BuiltInCategory.OST_PlumbingFixtures,
			(BuiltInCategory)(-2001200),
			BuiltInCategory.OST_Rebar,
			BuiltInCategory.OST_Roofs,
			BuiltInCategory.OST_Rooms,
			BuiltInCategory.OST_SecurityDevices,
			BuiltInCategory.OST_SpecialityEquipment,
			BuiltInCategory.OST_Sprinklers,
			BuiltInCategory.OST_Stairs,
			BuiltInCategory.OST_StructuralColumns,
			BuiltInCategory.OST_StructuralFoundation,
			BuiltInCategory.OST_StructuralFraming,
			BuiltInCategory.OST_StructuralStiffener,
			BuiltInCategory.OST_TelephoneDevices,
			(BuiltInCategory)(-2009600),
			BuiltInCategory.OST_Walls,
			BuiltInCategory.OST_Windows,
			BuiltInCategory.OST_Wire,
			(BuiltInCategory)(-2005012),
			(BuiltInCategory)(-2005025),
			(BuiltInCategory)(-2008084),
			(BuiltInCategory)(-2005028),
			(BuiltInCategory)(-2000460),
			(BuiltInCategory)(-2008017),
			(BuiltInCategory)(-2008061),
			(BuiltInCategory)(-2008003),
			(BuiltInCategory)(-2008014),
			(BuiltInCategory)(-2008038),
			(BuiltInCategory)(-2005003),
			(BuiltInCategory)(-2005004),
			(BuiltInCategory)(-2008086),
			(BuiltInCategory)(-2008004),
			(BuiltInCategory)(-2008048),
			(BuiltInCategory)(-2005026),
			(BuiltInCategory)(-2005006),
			(BuiltInCategory)(-2005013),
			(BuiltInCategory)(-2005024),
			(BuiltInCategory)(-2005255),
			(BuiltInCategory)(-2005254),
			(BuiltInCategory)(-2005253),
			(BuiltInCategory)(-2008088),
			(BuiltInCategory)(-2005008),
			(BuiltInCategory)(-2005251),
			(BuiltInCategory)(-2003405),
			(BuiltInCategory)(-2005027),
			(BuiltInCategory)(-2005009),
			(BuiltInCategory)(-2008078),
			(BuiltInCategory)(-2005017),
			(BuiltInCategory)(-2009011),
			(BuiltInCategory)(-2008056),
			(BuiltInCategory)(-2008060),
			(BuiltInCategory)(-2008047),
			(BuiltInCategory)(-2005021),
			(BuiltInCategory)(-2005010),
			(BuiltInCategory)(-2005250),
			(BuiltInCategory)(-2009020),
			(BuiltInCategory)(-2006080),
			(BuiltInCategory)(-2000266),
			(BuiltInCategory)(-2000480),
			(BuiltInCategory)(-2008080),
			(BuiltInCategory)(-2001269),
			(BuiltInCategory)(-2005016),
			(BuiltInCategory)(-2005014),
			(BuiltInCategory)(-2008100),
			(BuiltInCategory)(-2005023),
			(BuiltInCategory)(-2009040),
			(BuiltInCategory)(-2005018),
			(BuiltInCategory)(-2005019),
			(BuiltInCategory)(-2005015),
			(BuiltInCategory)(-2001355),
			(BuiltInCategory)(-2008076),
			(BuiltInCategory)(-2005030),
			(BuiltInCategory)(-2005011),
			(BuiltInCategory)(-2000450),
			(BuiltInCategory)(-2008057),
			BuiltInCategory.OST_Topography,
			(BuiltInCategory)(-2001342),
			(BuiltInCategory)(-2009526),
			(BuiltInCategory)(-2001341)
		};

            // A new list each time, so categories returned by an earlier QueryCategories handler
            // do not carry over into the next Setup.
            m_listCategory = new List<BuiltInCategory>(aComponents);

            if (QueryCategories != null)
            {
                List<Autodesk.Revit.DB.BuiltInCategory> ListCategory = new List<BuiltInCategory>();
                // The handler fills ListCategory in place. Nothing it adds is checked here, and
                // GetCategorySet drops ids the document does not know.
                QueryCategories(ListCategory);
                m_listCategory.AddRange(ListCategory);
            }

            // A non-null list is passed, so the filtered GetCategorySet is used rather than the
            // every-category GetCategorySetRex. Check is false, so the call binds or removes.
            return Setup(RevitApp, GetExtensionName, m_listCategory, false, Remove);
        }

        /// <summary>
        /// Checks the whole chain needed to reach a document: the application, the UIApplication
        /// (built here on first use), the active UI document and its Document.
        /// </summary>
        public override bool Valid()
        {
            if (RevitApp == null)
                return false;
            if (m_uiApp == null)
                m_uiApp = new Autodesk.Revit.UI.UIApplication(RevitApp);
            if (m_uiApp == null)
                return false;
            if (m_uiApp.ActiveUIDocument == null)
                return false;
            if (m_uiApp.ActiveUIDocument.Document == null)
                return false;
            return true;
        }

        /// <summary>
        /// Returns null instead of throwing when no project is open. Most public methods below test
        /// this before touching the document.
        /// </summary>
        public Autodesk.Revit.DB.Document ActiveDocument
        {
            get
            {
                if (Valid()) return m_uiApp.ActiveUIDocument.Document;
                return null;
            }
        }

        /// <summary>
        /// True when the element carries the Extensions-type parameter, that is, when the GUID
        /// loaded for it by GetParamData resolves on the element.
        /// </summary>
        public override bool ValidParameter(Element Element, REXParameter.ParameterType ParameterType)
        {
            Autodesk.Revit.DB.Parameter Parameter = GetElementParameter(Element, REXParameter.ParameterType.Extensions);
            if (Parameter == null) return false;
            return true;
        }

        /// <summary>
        /// Needs an open document, because ActiveDocument is null otherwise and the member access
        /// throws.
        /// </summary>
        public override Element GetProjectElement()
        {
            return ActiveDocument.ProjectInformation;
        }

        /// <summary>
        /// Inverse of GetElementId: it wraps the integer in an ElementId and looks it up in the
        /// active document. It returns null when no element has that id.
        /// </summary>
        public override Element GetElement(int Id)
        {
            Autodesk.Revit.DB.ElementId eid = new Autodesk.Revit.DB.ElementId(Id);
            return ActiveDocument.get_Element(eid);
        }

        public override int GetElementId(Element Element)
        {
            return Element.Id.IntegerValue;
        }

        public override bool Multiselection()
        {
            return Multiselection(true);
        }

        /// <summary>
        /// With HostsOnly set, each selected element is reduced to its host (or to itself if it has
        /// none) and compared only with the first such host. It returns true as soon as one
        /// differs. Example: two rebars in wall W give W and W, which is false; rebars in walls W1
        /// and W2 give true. Without HostsOnly, any selection of more than one element gives true.
        /// </summary>
        public override bool Multiselection(bool HostsOnly)
        {
            if (HostsOnly)
            {
                Element ElementPrev = null;
                foreach (Element Element in this.m_uiApp.ActiveUIDocument.Selection.Elements)
                {
                    Element ElementHost = GetHostElement(Element);
                    if (ElementHost == null)
                        ElementHost = Element;

                    if (ElementHost != null && ElementPrev == null)
                        ElementPrev = ElementHost;

                    else if (ElementHost != null && ElementPrev != null)
                    {
                        if (ElementHost.Id.IntegerValue != ElementPrev.Id.IntegerValue)
                        {
                            return true;
                        }
                    }
                }

                return false;
            }
            else
                return (bool)(this.m_uiApp.ActiveUIDocument.Selection.Elements.Size > 1);
        }

        public override bool NoSelection()
        {
            return (bool)(this.m_uiApp.ActiveUIDocument.Selection.Elements.Size == 0);
        }

        public override string GetExtensionIdFromSelection()
        {
            Element Element = null;
            return GetExtensionIdFromSelection(ref Element);
        }

        /// <summary>
        /// Tries the element passed in first, then each selected element in order. It returns the
        /// first non-empty id, and HostElementRet holds the element that carried it. When nothing
        /// is found the result is empty or null, and HostElementRet keeps its input.
        /// </summary>
        public override string GetExtensionIdFromSelection(ref Element HostElementRet)
        {
            string szId = "";

            if (HostElementRet != null)
            {
                // HostElementRet is both the input and the output. On success it is overwritten
                // with the host actually found.
                szId = GetExtensionIdFromElement(HostElementRet, ref HostElementRet);
                if (szId != "" && szId != null)
                    return szId;
            }

            foreach (Element Element in this.m_uiApp.ActiveUIDocument.Selection.Elements)
            {
                szId = GetExtensionIdFromElement(Element, ref HostElementRet);
                if (szId != "" && szId != null)
                    return szId;
            }

            return szId;
        }

        public override string GetExtensionIdFromElement(Element Element, ref Element HostElementRet)
        {
            return GetExtensionIdFromElement(Element, ref HostElementRet, true);
        }

        /// <summary>
        /// Runs two passes, first under UseParameters(true) and then under UseParameters(false),
        /// and returns on the first id found. The active set therefore stays on whichever pass
        /// returned, or on false when nothing was found. Callers that read other values afterwards
        /// see that set.
        /// </summary>
        public override string GetExtensionIdFromElement(Element Element, ref Element HostElementRet, bool RecognizeHost)
        {
            string szId = "";

            Element ElementHost = null;
            // For a rebar or an opening the id is read from the host element. With RecognizeHost
            // false, or for any other element, the element itself is read.
            if (RecognizeHost) ElementHost = GetHostElement(Element);
            if (ElementHost == null) ElementHost = Element;
            if (ElementHost == null) return szId;

            for (byte Param = 0; Param < 2; Param++)
            {
                if (Param == 0)
                    UseParameters(true);
                else
                    UseParameters(false);

                // Only elements whose state is Ok, Copied or Other are read. Any other state skips
                // this pass, including the reference fallback below.
                REXParameter.ParameterState nState = State(ElementHost, true);
                if (nState == REXParameter.ParameterState.Ok ||
                    nState == REXParameter.ParameterState.Copied ||
                    nState == REXParameter.ParameterState.Other)
                {
                    // The plain case: the Extension parameter on the host holds the id directly.
                    szId = GetValue(ElementHost, REXParameter.ParameterType.Extension);
                    if (szId != "" && szId != null)
                    {
                        HostElementRet = ElementHost;
                        return szId;
                    }
                    else
                    {
                        //Try to recognize it as a Reference
                        List<Element> aHostSource = new List<Element>();
                        // Fallback when the Extension parameter is empty. The original element
                        // (not the host) is given to GetExtensionsIdFromElement, which also
                        // collects module names from GetExtensions, and the first entry with its
                        // host is returned.
                        List<string> aszSourceId = GetExtensionsIdFromElement(Element, ref aHostSource);
                        if (aszSourceId != null && aszSourceId.Count > 0)
                        {
                            HostElementRet = aHostSource[0];
                            return aszSourceId[0];
                        }
                    }
                }
            }
            return szId;
        }

        public override string[] GetExtensionsIdFromSelection()
        {
            // Starts with no preferred host, so the ref overload searches the selection alone.
            Element Element = null;
            return GetExtensionsIdFromSelection(ref Element);
        }

        /// <summary>
        /// Gathers distinct extension ids over the whole selection. Each new id appends its host to
        /// HostElementsRet, so the entries appended here follow the order of the returned list.
        /// Both branches collect in the same way.
        /// </summary>
        public override List<string> GetExtensionsListIdFromSelection(ref List<Element> HostElementsRet)
        {
            List<string> aszId = new List<string>();
            if (HostElementsRet != null && HostElementsRet.Count > 0)
            {
                foreach (Element Element in this.m_uiApp.ActiveUIDocument.Selection.Elements)
                {
                    List<Element> aHosts = new List<Element>();
                    // aHosts is filled in step with aszNewId by GetExtensionsIdFromElement, so
                    // aHosts[i] is the host of aszNewId[i].
                    List<string> aszNewId = GetExtensionsIdFromElement(Element, ref aHosts);
                    if (aszNewId != null && aszNewId.Count > 0)
                    {
                        for (int i = 0; i < aszNewId.Count; i++)
                        {
                            // Removes duplicates across the selection. Example: two rebars in one
                            // wall yield the wall's id twice, and it is kept once with the first
                            // rebar's host.
                            if (!aszId.Contains(aszNewId[i]))
                            {
                                aszId.Add(aszNewId[i]);
                                HostElementsRet.Add(aHosts[i]);
                            }
                        }
                    }
                }

                return aszId;
            }
            else
            {
                foreach (Element Element in this.m_uiApp.ActiveUIDocument.Selection.Elements)
                {
                    List<Element> aHosts = new List<Element>();
                    List<string> aszNewId = GetExtensionsIdFromElement(Element, ref aHosts);
                    if (aszNewId != null && aszNewId.Count > 0)
                    {
                        for (int i = 0; i < aszNewId.Count; i++)
                        {
                            if (!aszId.Contains(aszNewId[i]))
                            {
                                aszId.Add(aszNewId[i]);
                                HostElementsRet.Add(aHosts[i]);
                            }
                        }
                    }
                }

                return aszId;
            }
        }

        public override List<string> GetExtensionsIdFromElement(Element Element, ref List<Element> HostElementsRet)
        {
            return GetExtensionsIdFromElement(Element, ref HostElementsRet, true);
        }

        /// <summary>
        /// Collects, in both parameter-set passes, the host's Extension value (only in an accepted
        /// state) and every non-empty module name from GetExtensions. Duplicates are skipped, and
        /// every entry appends ElementHost to HostElementsRet. Example: Extension "A" in pass one
        /// plus modules "A" and "B" gives ["A","B"] with hosts [h,h]. It returns null only when
        /// Element is null.
        /// </summary>
        public override List<string> GetExtensionsIdFromElement(Element Element, ref List<Element> HostElementsRet, bool RecognizeHost)
        {
            List<string> aszId = new List<string>();
            string szId = "";

            Element ElementHost = null;
            if (RecognizeHost)
                ElementHost = GetHostElement(Element);
            if (ElementHost == null) ElementHost = Element;
            if (ElementHost == null) return null;

            for (byte Param = 0; Param < 2; Param++)
            {
                if (Param == 0)
                    UseParameters(true);
                else
                    UseParameters(false);

                REXParameter.ParameterState nState = State(ElementHost, true);
                if (nState == REXParameter.ParameterState.Ok ||
                    nState == REXParameter.ParameterState.Copied ||
                    nState == REXParameter.ParameterState.Other)
                {
                    szId = GetValue(ElementHost, REXParameter.ParameterType.Extension);
                    if (szId != "" && szId != null)
                    {
                        if (!aszId.Contains(szId))
                        {
                            aszId.Add(szId);
                            HostElementsRet.Add(ElementHost);
                        }
                    }
                }

                // Module names are read in both passes whatever the parameter state is. Unlike the
                // Extension value, they do not depend on the state check above.
                List<REXExtensionModule> aModules = GetExtensions(ElementHost);
                if (aModules != null)
                {
                    foreach (REXExtensionModule Module in aModules)
                    {
                        if (Module.Name != "" && !aszId.Contains(Module.Name))
                        {
                            aszId.Add(Module.Name);
                            HostElementsRet.Add(ElementHost);
                        }
                    }
                }
            }
            return aszId;
        }

        /// <summary>
        /// The state of the element's host (a rebar's or an opening's), or of the element itself.
        /// The host is found directly: finding it through GetExtensionIdFromElement would ask this
        /// state again.
        /// </summary>
        public override REXParameter.ParameterState State(Element Element, bool RecognizeHost)
        {
            Element ElementHost = RecognizeHost ? GetHostElement(Element) : null;
            return State(ElementHost ?? Element);
        }

        /// <summary>
        /// Knows only two kinds of hosted element, Rebar and Opening. It returns null for any other
        /// element, for null input, or when the host is null, and callers then fall back to the
        /// element itself.
        /// </summary>
        public Element GetHostElement(Element Element)
        {
            if (Element != null)
            {
                if (Element is Autodesk.Revit.DB.Structure.Rebar)
                {
                    Autodesk.Revit.DB.Structure.Rebar Rebar = Element as Autodesk.Revit.DB.Structure.Rebar;
                    if (Rebar != null)
                    {
                        Element HostElement = Rebar.Host;
                        if (HostElement != null)
                            return HostElement;
                    }
                }
                else if (Element is Autodesk.Revit.DB.Opening)
                {
                    Autodesk.Revit.DB.Opening Opening = Element as Autodesk.Revit.DB.Opening;
                    if (Opening != null)
                    {
                        Element HostElement = Opening.Host;
                        if (HostElement != null)
                            return HostElement;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Writes a string through the parameter whose GUID belongs to Type. It returns false when
        /// the element does not carry that parameter, otherwise the result of Parameter.Set. Value
        /// is not changed here.
        /// </summary>
        public override bool SetValue(Element Element, REXParameter.ParameterType Type, ref string Value)
        {
            Parameter Parameter = GetElementParameter(Element, Type);

            if (Parameter != null)
                return Parameter.Set(Value);
            return false;
        }

        /// <summary>
        /// Returns "" when the parameter is not on the element. AsString can return null, for
        /// example for a parameter that is not a string, which is why callers test both "" and
        /// null.
        /// </summary>
        public override string GetValue(Element Element, REXParameter.ParameterType Type)
        {
            Parameter Parameter = GetElementParameter(Element, Type);

            if (Parameter != null)
                return Parameter.AsString();

            return "";
        }

        public string REXParametersFile
        {
            get { return m_szParamFile; }
            set { m_szParamFile = value; }
        }

        /// <summary>
        /// Short overload: Check false.
        /// </summary>
        protected virtual bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, DelegateGetExtensionName GetExtensionName, List<Autodesk.Revit.DB.BuiltInCategory> ListCategory)
        {
            return Setup(RevitApp, GetExtensionName, ListCategory, false);
        }

        /// <summary>
        /// Short overload: Remove false.
        /// </summary>
        protected virtual bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, DelegateGetExtensionName GetExtensionName, List<Autodesk.Revit.DB.BuiltInCategory> ListCategory, bool Check)
        {
            return Setup(RevitApp, GetExtensionName, ListCategory, Check, false);
        }

        /// <summary>
        /// Sequence: store the application, capture the user's shared-parameter file name, resolve
        /// GUIDs for both parameter sets, then either answer a check, skip when already bound and
        /// current, or bind or remove on the chosen categories. Every exit after the capture goes
        /// through EndSetup.
        /// </summary>
        protected virtual bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, DelegateGetExtensionName GetExtensionName, List<Autodesk.Revit.DB.BuiltInCategory> ListCategory,
                            bool Check, bool Remove)
        {
            if (RevitApp == null)
                return false;
            // Must be stored before ActiveDocument is read, because Valid returns false while
            // RevitApp is null.
            this.RevitApp = RevitApp;
            this.AppRef = RevitApp;
            this.GetExtensionName = GetExtensionName;

            // Returning here leaves SharedParametersFilename untouched, since nothing has been
            // captured yet.
            if (ActiveDocument == null)
                return false;

            try
            {
                // Captured before GetParamDefinitionFile overwrites it with the REX path. EndSetup
                // writes it back.
                m_szSavedParamFile = RevitApp.SharedParametersFilename;

                Autodesk.Revit.DB.DefinitionFile DefinitionFile = null;
                // After this call the parameter set chosen by UseParameters(false) stays active.
                // The file opened and the group name used in SetupParameters or RemoveParameters
                // both belong to that second set.
                if (!GetParamDefinitionFile(out DefinitionFile))
                {
                    EndSetup();
                    return false;
                }

                if (DefinitionFile == null)
                {
                    EndSetup();
                    return false;
                }

                bool bUpdateData = false;

                Autodesk.Revit.DB.Element ProjectElement = this.ActiveDocument.ProjectInformation;
                // Check mode only reports whether the project information element already carries
                // the Parameters-type parameter, and binds nothing.
                if (Check)
                {
                    if (GetElementParameter(ProjectElement, REXParameter.ParameterType.Parameters) != null)
                    {
                        EndSetup();
                        return true;
                    }
                    else
                    {
                        EndSetup();
                        return false;
                    }
                }
                else
                {
                    // A Tag parameter on the project information element means the group is
                    // already bound. MustUpdate then decides whether to rebind; if it says no,
                    // Setup ends successfully with no change. In Remove mode this test is skipped.
                    if (!Remove && ProjectElement != null &&
                        GetElementParameter(ProjectElement, REXParameter.ParameterType.Tag) != null)
                    {
                        // When true, SetupParameters keeps element values across the rebinding by
                        // saving them before it and restoring them after it.
                        bUpdateData = MustUpdate();
                        if (!bUpdateData)
                        {
                            EndSetup();
                            return true;
                        }
                    }
                }
                Autodesk.Revit.DB.CategorySet BindCategorySet;
                // A null list, as Exists passes, falls to GetCategorySetRex, which takes every
                // category that allows bound parameters.
                if (ListCategory != null)
                {
                    BindCategorySet = GetCategorySet(ListCategory);
                    if (BindCategorySet == null)
                    {
                        EndSetup();
                        return false;
                    }
                }
                else
                {
                    BindCategorySet = GetCategorySetRex();
                    if (BindCategorySet == null)
                    {
                        EndSetup();
                        return false;
                    }
                }

                // Both paths act on the definitions of the group named by GetParamGroupName in the
                // file opened last.
                if (Remove)
                    RemoveParameters(BindCategorySet, DefinitionFile);
                else
                    SetupParameters(BindCategorySet, DefinitionFile, bUpdateData);

                EndSetup();
                return true;
            }
            catch (Exception exc)
            {
                Logger.AddLogError(Logger.LogSeverity.Error, "REXParameters.Setup exception!:", exc);
            }

            EndSetup();
            return false;
        }

        /// <summary>
        /// Restores the user's shared-parameter file name. An override that does not call this base
        /// version leaves the REX file name set in the application.
        /// </summary>
        protected virtual void EndSetup()
        {
            try
            {
                ResetParamFile();
            }
            catch (Exception exc)
            {
                Logger.AddLogError(Logger.LogSeverity.Error, "REXParameters.EndSetup exception!:", exc);
            }
        }

        /// <summary>
        /// For each parameter set in turn, it points the application at that set's file, opens it
        /// and copies the definition GUIDs into Parameters. It fails as soon as either file is
        /// missing or lacks its group, and the first set's GUIDs are then already updated.
        /// </summary>
        private bool GetParamDefinitionFile(out Autodesk.Revit.DB.DefinitionFile DefinitionFile)
        {
            DefinitionFile = null;

            for (byte Param = 0; Param < 2; Param++)
            {
                if (Param == 0)
                    UseParameters(true);
                else
                    UseParameters(false);

                // Must come before OpenParamDefinitionFile, because OpenSharedParameterFile reads
                // whatever file SharedParametersFilename names.
                SetParamFile();

                DefinitionFile = OpenParamDefinitionFile();
                if (DefinitionFile == null) return false;

                if (!GetParamData(DefinitionFile))
                    return false;
            }


            return true;
        }

        private void SetParamFile()
        {
            RevitApp.SharedParametersFilename = GetParamFilePath();
        }

        /// <summary>
        /// An empty or null saved name leaves the current SharedParametersFilename as it is. After
        /// a restore the field is nulled, so a second call does nothing.
        /// </summary>
        private void ResetParamFile()
        {
            if (m_szSavedParamFile != null && m_szSavedParamFile != "")
            {
                RevitApp.SharedParametersFilename = m_szSavedParamFile;
                m_szSavedParamFile = null;
            }
        }

        /// <summary>
        /// Both files sit in the "Revit" folder of the ProdComplArchiv path. The file named after
        /// the service is chosen when the current set is active, and the file named after the
        /// product key otherwise, matching the choice in GetParamGroupName.
        /// </summary>
        private string GetParamFilePath()
        {
            Autodesk.REX.Common.REXEnvironment EnvRex =
                new Autodesk.REX.Common.REXEnvironment(RexConstants.GetServiceName());

            if (Parameters == ParametersCurrent)
                return System.IO.Path.Combine(EnvRex.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.ProdComplArchiv, "Revit"), m_szRexParamFileComp);

            return System.IO.Path.Combine(EnvRex.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.ProdComplArchiv, "Revit"), m_szRexParamFile);
        }

        private Autodesk.Revit.DB.DefinitionFile OpenParamDefinitionFile()
        {
            Autodesk.Revit.DB.DefinitionFile DefinitionFile = null;

            // The file is opened only if it exists on disk. A missing file or a failed open is
            // logged, and null is returned.
            if (System.IO.File.Exists(RevitApp.SharedParametersFilename))
                DefinitionFile = RevitApp.OpenSharedParameterFile();

            if (DefinitionFile == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "No parameters file!:" + RevitApp.SharedParametersFilename);
                return null;
            }

            return DefinitionFile;
        }

        /// <summary>
        /// Finds the group by exact name, then matches each definition to a REXParameter by name,
        /// ignoring case, through GetParameterName, and stores the definition's GUID in
        /// Parameter.Id. Parameters with no matching definition keep their previous Id. A missing
        /// group makes the call fail.
        /// </summary>
        private bool GetParamData(Autodesk.Revit.DB.DefinitionFile DefinitionFile)
        {
            Autodesk.Revit.DB.DefinitionGroup DefinitionGroup = null;

            string szGroupName = GetParamGroupName();

            foreach (Autodesk.Revit.DB.DefinitionGroup dg in DefinitionFile.Groups)
            {
                if (dg.Name == szGroupName)
                {
                    DefinitionGroup = dg;
                    break;
                }
            }

            if (DefinitionGroup == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "No REX group for parameters!:" + DefinitionGroup);
                return false;
            }

            foreach (Autodesk.Revit.DB.ExternalDefinition ExternalDefinition in DefinitionGroup.Definitions)
            {
                foreach (REXParameter Parameter in Parameters)
                {
                    if (GetParameterName(Parameter.Name).ToLower() == ExternalDefinition.Name.ToLower())
                    {
                        Parameter.Id = ExternalDefinition.GUID;
                    }
                }
            }


            return true;
        }

        /// <summary>
        /// Walks the document's categories and inserts each one whose id equals a list entry and
        /// that allows bound parameters. List ids the document lacks are skipped, so the set can
        /// come back empty, but not null.
        /// </summary>
        private Autodesk.Revit.DB.CategorySet GetCategorySet(List<Autodesk.Revit.DB.BuiltInCategory> aListCategory)
        {
            Autodesk.Revit.DB.CategorySet CategorySet = RevitApp.Create.NewCategorySet();

            if (CategorySet == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "Can't create categories!");
                return null;
            }
            CategorySet.Clear();

            foreach (Autodesk.Revit.DB.Category Category in ActiveDocument.Settings.Categories)
            {
                foreach (Autodesk.Revit.DB.BuiltInCategory bic in aListCategory)
                {
                    int nBic = (int)bic;
                    if (Category.Id.IntegerValue == nBic)
                    {
                        // A matching category that disallows bound parameters ends the search for
                        // that category without inserting it.
                        if (!Category.AllowsBoundParameters) break;
                        CategorySet.Insert(Category);
                        break;
                    }
                }
            }

            return CategorySet;
        }

        /// <summary>
        /// Every category of the document that allows bound parameters, with no filtering.
        /// </summary>
        private Autodesk.Revit.DB.CategorySet GetCategorySetRex()
        {
            Autodesk.Revit.DB.CategorySet CategorySet = RevitApp.Create.NewCategorySet();

            if (CategorySet == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "Can't create categories!");
                return null;
            }

            foreach (Autodesk.Revit.DB.Category Category in ActiveDocument.Settings.Categories)
            {
                if (Category.AllowsBoundParameters)
                    CategorySet.Insert(Category);
            }

            return CategorySet;
        }

        /// <summary>
        /// Single-category form of the filtered set: at most one category is inserted.
        /// </summary>
        private Autodesk.Revit.DB.CategorySet GetCategorySet(Autodesk.Revit.DB.BuiltInCategory ListCategory)
        {
            Autodesk.Revit.DB.CategorySet CategorySet = RevitApp.Create.NewCategorySet();

            if (CategorySet == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "Can't create categories!");
                return null;
            }
            CategorySet.Clear();

            foreach (Autodesk.Revit.DB.Category Category in ActiveDocument.Settings.Categories)
            {
                if (Category.Id.IntegerValue == (int)ListCategory)
                {
                    if (!Category.AllowsBoundParameters) break;
                    CategorySet.Insert(Category);
                    break;
                }
            }

            return CategorySet;
        }

        /// <summary>
        /// For example "K" gives "REXParams.K.txt"; an empty or null name gives "REXParams.txt".
        /// </summary>
        private string GetParamName(string FileName)
        {
            if (FileName != "" && FileName != null)
                return "REXParams." + FileName + ".txt";
            else
                return "REXParams.txt";
        }

        /// <summary>
        /// For example "S" gives "Extensions.S"; an empty or null name gives "REX".
        /// </summary>
        private string GetParamGroupStr(string GroupParam)
        {
            if (GroupParam != "" && GroupParam != null)
                return "Extensions." + GroupParam;
            else
                return "REX";
        }

        /// <summary>
        /// Makes the same set choice as GetParamFilePath, so the group name always matches the file
        /// currently opened.
        /// </summary>
        private string GetParamGroupName()
        {
            if (Parameters == ParametersCurrent)
                return GetParamGroupStr(RexConstants.GetServiceName());
            else
                return GetParamGroupStr(RexConstants.GetProductKey());
        }

        /// <summary>
        /// Snapshots the non-empty value of each parameter of the active set on every element in
        /// m_listCategory's categories, keyed by integer element id. Elements with no values are
        /// not stored. An exception is logged and stops collecting, and the entries gathered so far
        /// stay in the cache.
        /// </summary>
        private void SaveParametersValues()
        {
            if (ActiveDocument == null) return;
            int ElementsCount = 0;
            try
            {
                IList<Element> aComponents = GetElements();
                foreach (Autodesk.Revit.DB.Element Element in aComponents)
                {
                    if (Element != null)
                    {
                        // UpdateParametersCache is created on first use and stays null until some
                        // element is found.
                        if (UpdateParametersCache == null)
                            UpdateParametersCache = new Dictionary<int, Dictionary<REXParameter.ParameterType, string>>();

                        Dictionary<REXParameter.ParameterType, string> aParametersCache = new Dictionary<REXParameter.ParameterType, string>();
                        for (int i = 0; i < Parameters.Count; i++)
                        {
                            string szValue = GetValue(Element, Parameters[i].Type);
                            if (!string.IsNullOrEmpty(szValue))
                            {
                                aParametersCache.Add(Parameters[i].Type, szValue);
                            }
                        }

                        if (aParametersCache.Count > 0)
                        {
                            UpdateParametersCache.Add(Element.Id.IntegerValue, aParametersCache);
                        }

                        ElementsCount++;
                    }
                }
            }
            catch (Exception exc)
            {
                Logger.AddLogError(Logger.LogSeverity.Error, "Error storing parameters data!", exc);
            }
        }

        /// <summary>
        /// Writes each cached value back through SetValue, skipping elements no longer in the
        /// document. The cache is then cleared and set to null, so the next save starts fresh. The
        /// early returns leave the method before that reset.
        /// </summary>
        private void RestoreParametersValues()
        {
            try
            {
                if (UpdateParametersCache == null) return;
                if (ActiveDocument == null) return;

                foreach (int ElementId in UpdateParametersCache.Keys)
                {
                    Autodesk.Revit.DB.ElementId eid = new Autodesk.Revit.DB.ElementId(ElementId);
                    Autodesk.Revit.DB.Element Element = ActiveDocument.get_Element(eid);
                    if (Element != null)
                    {
                        Dictionary<REXParameter.ParameterType, string> aParametersCache = UpdateParametersCache[ElementId];
                        if (aParametersCache != null)
                        {
                            foreach (REXParameter.ParameterType ParamCacheType in aParametersCache.Keys)
                            {
                                string szValue = aParametersCache[ParamCacheType];
                                SetValue(Element, ParamCacheType, ref szValue);
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Logger.AddLogError(Logger.LogSeverity.Error, "Error restoring parameters data!", exc);
            }

            UpdateParametersCache.Clear();
            UpdateParametersCache = null;
        }


        /// <summary>
        /// Binds without an update pass, so existing values are neither saved nor restored.
        /// </summary>
        private void SetupParameters(Autodesk.Revit.DB.CategorySet CategorySet, Autodesk.Revit.DB.DefinitionFile DefinitionFile)
        {
            SetupParameters(CategorySet, DefinitionFile, false);
        }

        /// <summary>
        /// Binds every definition of the group to CategorySet as instance parameters. With Update
        /// set, the values are read before each definition's binding is removed and are written
        /// back after it is inserted again, so values survive the rebinding. SaveParametersVersion
        /// runs only if no exception escaped.
        /// </summary>
        private void SetupParameters(Autodesk.Revit.DB.CategorySet CategorySet, Autodesk.Revit.DB.DefinitionFile DefinitionFile, bool Update)
        {
            Autodesk.Revit.DB.DefinitionGroup DefinitionGroup = null;

            string szGroupName = GetParamGroupName();

            foreach (Autodesk.Revit.DB.DefinitionGroup dg in DefinitionFile.Groups)
            {
                if (dg.Name == szGroupName)
                {
                    DefinitionGroup = dg;
                    break;
                }
            }

            if (DefinitionGroup == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "No REX group for parameters!:" + DefinitionGroup);
                return;
            }



            // Progress hooks: the count is given once, then OnStepBinding is called once per
            // definition, and OnEndBinding is called even after an exception.
            OnStartBinding(DefinitionGroup.Definitions.Size - 1);
            Autodesk.Revit.DB.BindingMap BindingMap = null;
            Autodesk.Revit.DB.InstanceBinding InstanceBinding = null;

            try
            {
                if (Update)
                    SaveParametersValues();

                BindingMap = ActiveDocument.ParameterBindings;
                if (BindingMap != null)
                {
                    // A single InstanceBinding is shared by all definitions, so every parameter of
                    // the group ends up on the same categories.
                    InstanceBinding = RevitApp.Create.NewInstanceBinding(CategorySet);

                    if (InstanceBinding != null)
                    {
                        foreach (Autodesk.Revit.DB.ExternalDefinition ExternalDefinition in DefinitionGroup.Definitions)
                        {
                            OnStepBinding();

                            // Removing first lets Insert replace the binding with the current
                            // category set during an update.
                            if (Update)
                                BindingMap.Remove(ExternalDefinition);

                            Autodesk.Revit.DB.ExternalDefinition Definition = ExternalDefinition;

                            if (Definition != null)
                            {
                                try
                                {
                                    // A failure to bind one definition is logged, and the loop
                                    // goes on with the rest.
                                    BindingMap.Insert(Definition, InstanceBinding);
                                }
                                catch (Exception exc)
                                {
                                    Logger.AddLogError(Logger.LogSeverity.Error, "Error binding parameter!:" + ExternalDefinition.Name, exc);
                                }

                                if (Definition.Name == "")
                                    Logger.AddLogWarning(Logger.LogSeverity.Error, "Error binding parameter!:" + ExternalDefinition.Name);
                            }
                            else
                                Logger.AddLogWarning(Logger.LogSeverity.Error, "Error binding parameter! Null definition.");
                        }
                    }
                }


                if (Update)
                    RestoreParametersValues();


                // Stored only after binding, and restored values have been written by then.
                SaveParametersVersion();

            }
            catch (Exception exc)
            {
                Logger.AddLogError(Logger.LogSeverity.Error, "Error binding parameters!", exc);
            }

            OnEndBinding();
        }

        /// <summary>
        /// Removes from the document's BindingMap every definition of the group found in the file,
        /// with the same progress hooks and logging as binding.
        /// </summary>
        private void RemoveParameters(Autodesk.Revit.DB.CategorySet CategorySet, Autodesk.Revit.DB.DefinitionFile DefinitionFile)
        {
            Autodesk.Revit.DB.DefinitionGroup DefinitionGroup = null;

            string szGroupName = GetParamGroupName();

            foreach (Autodesk.Revit.DB.DefinitionGroup dg in DefinitionFile.Groups)
            {
                if (dg.Name == szGroupName)
                {
                    DefinitionGroup = dg;
                    break;
                }
            }

            if (DefinitionGroup == null)
            {
                Logger.AddLogWarning(Logger.LogSeverity.Error, "No REX group for parameters!:" + DefinitionGroup);
                return;
            }

            OnStartBinding(DefinitionGroup.Definitions.Size - 1);

            try
            {
                Autodesk.Revit.DB.BindingMap BindingMap = ActiveDocument.ParameterBindings;
                if (BindingMap != null)
                {
                    Autodesk.Revit.DB.InstanceBinding InstanceBinding = RevitApp.Create.NewInstanceBinding(CategorySet);

                    if (InstanceBinding != null)
                    {

                        foreach (Autodesk.Revit.DB.ExternalDefinition ExternalDefinition in DefinitionGroup.Definitions)
                        {
                            OnStepBinding();

                            BindingMap.Remove(ExternalDefinition);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Logger.AddLogError(Logger.LogSeverity.Error, "Error removing parameters!", exc);
            }

            OnEndBinding();
        }

        /// <summary>
        /// Progress hook, empty here. The binding loops call it once, before the first definition.
        /// </summary>
        public virtual void OnStartBinding(int Length)
        {
        }

        /// <summary>
        /// Progress hook, empty here, called once per definition.
        /// </summary>
        public virtual void OnStepBinding()
        {
        }

        /// <summary>
        /// Progress hook, empty here, called once the loop ends or fails.
        /// </summary>
        public virtual void OnEndBinding()
        {
        }

        /// <summary>
        /// Collects the document elements whose category is in m_listCategory, combining one
        /// category filter per entry with OR. The list is normally filled by Setup; without it an
        /// empty list is used.
        /// </summary>
        public IList<Element> GetElements()
        {
            if (m_listCategory == null)
                m_listCategory = new List<BuiltInCategory>();

            FilteredElementCollector collector = new FilteredElementCollector(ActiveDocument);
            IList<ElementFilter> filterList = new List<ElementFilter>();

            foreach (Autodesk.Revit.DB.BuiltInCategory category in m_listCategory)
            {
                filterList.Add(new ElementCategoryFilter(category));
            }

            return collector.WherePasses(new Autodesk.Revit.DB.LogicalOrFilter(filterList)).ToElements();
        }

        /// <summary>
        /// For every element whose state is Ok, Copied or Other, it appends one "name &gt; value"
        /// line per parameter of the active set. The order is the collector's element order, then
        /// the order of Parameters.
        /// </summary>
        public void Dump(ref List<string> TextLines)
        {
            IList<Element> aComponents = GetElements();

            foreach (Autodesk.Revit.DB.Element Component in aComponents)
            {
                if (Component != null)
                {
                    REXParameter.ParameterState ParamStatus = State(Component, true);
                    if (ParamStatus == REXParameter.ParameterState.Ok ||
                        ParamStatus == REXParameter.ParameterState.Copied ||
                        ParamStatus == REXParameter.ParameterState.Other)
                    {
                        foreach (REXParameter Parameter in Parameters)
                        {
                            string szValue = GetValue(Component, Parameter.Type);
                            TextLines.Add(GetParameterName(Parameter.Name) + " > " + szValue);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The GUID comes from ParameterId for that type, which in turn holds the value set by
        /// GetParamData.
        /// </summary>
        public Parameter GetElementParameter(Element Element, REXParameter.ParameterType Type)
        {
            Guid Id = ParameterId(Type);
            return GetElementParameter(Element, Id);
        }

        /// <summary>
        /// An exception from get_Parameter is logged and turned into null, so callers treat it
        /// exactly like a missing parameter.
        /// </summary>
        public Parameter GetElementParameter(Element Element, Guid Id)
        {
            try
            {
                return Element.get_Parameter(Id);
            }
            catch (Exception exc)
            {
                Logger.AddLog("");
                Logger.AddLogError(Logger.LogSeverity.Error, "REXParameters.GetElementParameter exception!:", exc);
                return null;
            }
        }

        /// <summary>
        /// The project information element's Group parameter holds the serialized id-to-UniqueId
        /// record. It returns null when there is no document, when the value is empty, or when
        /// deserialization fails; App is only tested for null.
        /// </summary>
        public Dictionary<int, string> LoadGeneratedElements(Autodesk.Revit.ApplicationServices.Application App)
        {
            if (App == null)
                return null;

            if (ActiveDocument == null)
                return null;
            Element ProjectInformationElement = ActiveDocument.ProjectInformation;

            if (ProjectInformationElement != null)
            {
                string[] aszStrRep = new string[1];
                aszStrRep[0] = GetValue(ProjectInformationElement, REXParameter.ParameterType.Group);

                if (aszStrRep[0] != null && aszStrRep[0] != "")
                {
                    Dictionary<int, string> aszIDGuid = new Dictionary<int, string>();

                    if (REXSerialization.LoadFromString(ref aszStrRep, ref aszIDGuid))
                    {
                        return aszIDGuid;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Records every selected element, with the default pruning of stale entries first.
        /// </summary>
        public bool SaveGeneratedSelectedElements(Autodesk.Revit.ApplicationServices.Application App)
        {
            if (App == null)
                return false;

            if (ActiveDocument == null)
                return false;

            List<int> aiSelectedId = new List<int>();

            foreach (Element Element in this.m_uiApp.ActiveUIDocument.Selection.Elements)
            {
                aiSelectedId.Add(Element.Id.IntegerValue);
            }

            return SaveGeneratedElements(App, aiSelectedId);
        }

        public bool SaveGeneratedElements(Autodesk.Revit.ApplicationServices.Application App, List<int> Elements)
        {
            return SaveGeneratedElements(App, Elements, true);
        }

        /// <summary>
        /// Optionally prunes stale entries, then merges: each given id is stored with the element's
        /// current UniqueId, and ids whose element is gone are dropped. Example: stored {5:"a"},
        /// Elements [5,7], element 5 now "b" and 7 missing gives {5:"b"}. The record is written
        /// back to the Group parameter.
        /// </summary>
        public bool SaveGeneratedElements(Autodesk.Revit.ApplicationServices.Application App, List<int> Elements, bool VerifyDeleted)
        {
            if (App == null)
                return false;

            if (ActiveDocument == null)
                return false;

            // VerifyGeneratedElements writes its own result back, so the load below already sees
            // the pruned record.
            if (VerifyDeleted)
                VerifyGeneratedElements(App);

            Element ProjectInformationElement = ActiveDocument.ProjectInformation;
            Autodesk.Revit.DB.ElementId eid = null;

            Dictionary<int, string> aszIDGuid = LoadGeneratedElements(App);
            if (aszIDGuid != null)
            {
                foreach (int iId in Elements)
                {
                    if (aszIDGuid.ContainsKey(iId))
                        aszIDGuid.Remove(iId);
                    eid = new Autodesk.Revit.DB.ElementId(iId);
                    Element Element = ActiveDocument.get_Element(eid);
                    if (Element != null)
                        aszIDGuid.Add(iId, Element.UniqueId);
                }
            }
            else
            {
                aszIDGuid = new Dictionary<int, string>();

                foreach (int iId in Elements)
                {
                    eid = new Autodesk.Revit.DB.ElementId(iId);
                    Element Element = ActiveDocument.get_Element(eid);
                    if (Element != null)
                        aszIDGuid.Add(iId, Element.UniqueId);
                }
            }

            // SaveToString works on a string array by ref, and the serialized form lands in
            // element 0.
            string[] aszStrRep = new string[1];
            // The && short-circuits, so nothing is written when serialization fails.
            return REXSerialization.SaveToString(ref aszStrRep, ref aszIDGuid) &&
                SetValue(ProjectInformationElement, REXParameter.ParameterType.Group, ref aszStrRep[0]);

        }

        /// <summary>
        /// Drops the given ids from the record without deleting any element. It returns true only
        /// when something was removed and the write succeeded, and false when nothing matched or
        /// there is no record.
        /// </summary>
        public bool FreeGeneratedElements(Autodesk.Revit.ApplicationServices.Application App, List<int> Elements)
        {
            if (App == null)
                return false;

            if (ActiveDocument == null)
                return false;

            Dictionary<int, string> aszIDGuid = LoadGeneratedElements(App);
            if (aszIDGuid != null)
            {
                bool bModified = false;

                // A copy of the keys, because removing entries while enumerating Keys would throw
                // InvalidOperationException.
                List<int> alKeys = new List<int>();
                foreach (int k in aszIDGuid.Keys)
                {
                    alKeys.Add(k);
                }


                foreach (int key in alKeys)
                {
                    if (Elements.Contains(key))
                    {
                        aszIDGuid.Remove(key);
                        if (!bModified) bModified = true;
                    }
                }

                if (bModified)
                {
                    Element ProjectInformationElement = ActiveDocument.ProjectInformation;
                    if (ProjectInformationElement != null)
                    {
                        string[] aszStrRep = new string[1];
                        if (REXSerialization.SaveToString(ref aszStrRep, ref aszIDGuid))
                        {
                            return SetValue(ProjectInformationElement, REXParameter.ParameterType.Group, ref aszStrRep[0]);
                        }
                    }
                }
            }
            return false;
        }

        public bool ClearGeneratedElements(Autodesk.Revit.ApplicationServices.Application App)
        {
            return ClearGeneratedElements(App, false);
        }

        /// <summary>
        /// Deletes recorded elements from the document. With All, every recorded element whose
        /// UniqueId still matches is deleted; without it, only selected elements that are recorded
        /// with a matching UniqueId. With All false and an empty selection it returns true at once.
        /// Otherwise it returns the write result, or false when nothing was deleted.
        /// </summary>
        public bool ClearGeneratedElements(Autodesk.Revit.ApplicationServices.Application App, bool All)
        {
            if (App == null)
                return false;

            if (ActiveDocument == null)
                return false;

            if (!All)
                if (m_uiApp.ActiveUIDocument.Selection == null || m_uiApp.ActiveUIDocument.Selection.Elements.Size == 0)
                    return true;

            bool bModified = false;

            Dictionary<int, string> aszIDGuid = LoadGeneratedElements(App);
            if (aszIDGuid != null)
            {
                List<int> alKeys = new List<int>();
                foreach (int k in aszIDGuid.Keys)
                {
                    alKeys.Add(k);
                }

                if (All)
                {
                    foreach (int key in alKeys)
                    {
                        try
                        {
                            Autodesk.Revit.DB.ElementId eid = new Autodesk.Revit.DB.ElementId(key);
                            Element Element = ActiveDocument.get_Element(eid);
                            // The UniqueId comparison stops a different element that now holds the
                            // same integer id from being deleted.
                            if (Element != null &&
                                Element.UniqueId == aszIDGuid[key])
                            {
                                ActiveDocument.Delete(Element);
                                aszIDGuid.Remove(key);
                                if (!bModified) bModified = true;
                            }
                        }
                        catch { }
                    }
                }
                else if (m_uiApp.ActiveUIDocument.Selection != null)
                {
                    string szElementIdInDictionary;
                    foreach (Element Element in this.m_uiApp.ActiveUIDocument.Selection.Elements)
                    {
                        if (aszIDGuid.TryGetValue(Element.Id.IntegerValue, out szElementIdInDictionary))
                            if (szElementIdInDictionary == Element.UniqueId)
                            {
                                int iDeletedId = Element.Id.IntegerValue;
                                ActiveDocument.Delete(Element);
                                aszIDGuid.Remove(iDeletedId);
                                if (!bModified) bModified = true;
                            }
                    }
                }

            }

            if (bModified)
            {
                Element ProjectInformationElement = ActiveDocument.ProjectInformation;
                if (ProjectInformationElement != null)
                {
                    string[] aszStrRep = new string[1];
                    if (REXSerialization.SaveToString(ref aszStrRep, ref aszIDGuid))
                    {
                        return SetValue(ProjectInformationElement, REXParameter.ParameterType.Group, ref aszStrRep[0]);
                    }
                }
            }
            return bModified;
        }

        /// <summary>
        /// Drops every entry whose element is gone or whose UniqueId no longer matches. The record
        /// is written back only when it changed, and the result is the write's result, or false
        /// when nothing changed.
        /// </summary>
        public bool VerifyGeneratedElements(Autodesk.Revit.ApplicationServices.Application App)
        {
            if (App == null)
                return false;

            if (ActiveDocument == null)
                return false;

            bool bModified = false;

            Dictionary<int, string> aszIDGuid = LoadGeneratedElements(App);
            if (aszIDGuid != null)
            {

                List<int> alKeys = new List<int>();
                foreach (int k in aszIDGuid.Keys)
                {
                    alKeys.Add(k);
                }

                foreach (int key in alKeys)
                {
                    try
                    {
                        Autodesk.Revit.DB.ElementId eid = new Autodesk.Revit.DB.ElementId(key);
                        Element Element = ActiveDocument.get_Element(eid);
                        if (Element == null)
                        {
                            aszIDGuid.Remove(key);
                            if (!bModified) bModified = true;
                            continue;
                        }

                        if (Element.UniqueId != aszIDGuid[key])
                        {
                            aszIDGuid.Remove(key);
                            if (!bModified) bModified = true;
                            continue;
                        }
                    }
                    catch { }
                }

                if (bModified)
                {
                    Element ProjectInformationElement = ActiveDocument.ProjectInformation;
                    if (ProjectInformationElement != null)
                    {
                        string[] aszStrRep = new string[1];
                        if (REXSerialization.SaveToString(ref aszStrRep, ref aszIDGuid))
                        {
                            return SetValue(ProjectInformationElement, REXParameter.ParameterType.Group, ref aszStrRep[0]);
                        }
                    }
                }
            }
            return bModified;
        }

        /// <summary>
        /// Switches the active parameter set and then tests it. The chosen set stays active after
        /// the call returns.
        /// </summary>
        protected bool ParametersBinded(bool Compatible)
        {
            UseParameters(Compatible);

            return ParametersBinded();
        }

        /// <summary>
        /// Uses the same test Setup uses to detect an existing binding: the Tag parameter on the
        /// project information element. It needs an open document, because ActiveDocument is
        /// otherwise null.
        /// </summary>
        protected bool ParametersBinded()
        {
            Element Element = ActiveDocument.ProjectInformation;
            if (Element != null && GetElementParameter(Element, REXParameter.ParameterType.Tag) != null)
            {
                return true;
            }

            return false;
        }
    }
}

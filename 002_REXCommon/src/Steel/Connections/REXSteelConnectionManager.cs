/*
 * Copies a steel connection from one host application to another. It reads the connection through
 * its module's API in the source context and recreates it in the destination context. Callers set
 * both contexts first, each built from a context kind plus host application objects. The Revit and
 * Robot kinds recognise their own connection elements and name the module that owns them. Export
 * loads that module's API, reads the connection's elements and data, maps the elements through the
 * supplied mapper, then creates and fills a new connection on the mapped elements. A failure at
 * any stage returns null with a matching result code.
 */
using System.Collections.Generic;
using System.Linq;
using Autodesk.REX.Common;

namespace REX.Common.Steel.Connections
{
    public class REXSteelConnectionManager
    {
        REXContext m_Context = null;

        /// <summary>
        /// Set by SetSourceContext and SetDestContext; null until then, and also null when
        /// CreateContext does not handle the requested kind.
        /// </summary>
        REXSteelConnectionContext m_SourceContext = null;
        REXSteelConnectionContext m_DestContext = null;

        /// <summary>
        /// Successfully loaded module APIs, keyed by module name; a failed load is not stored, so a
        /// later call tries again.
        /// </summary>
        Dictionary<string, API.Steel.ISteelConnection> m_ExtensionsAPI = null;

        /// <summary>
        /// Translates the source connection's elements into their destination counterparts during
        /// Export.
        /// </summary>
        IElementMapper m_ElementMapper;
        /// <summary>
        /// Handed to each module API once, when GetAPI first caches it.
        /// </summary>
        API.Steel.IContentConverter m_ContentConverter;

        public REXSteelConnectionManager(REXContext context, API.Steel.IContentConverter contentConverter, IElementMapper elementMapper)
        {
            m_Context = context;
            m_ElementMapper = elementMapper;
            m_ContentConverter = contentConverter;
            m_ExtensionsAPI = new Dictionary<string, API.Steel.ISteelConnection>();
        }

        /// <summary>
        /// Must be called before Export; the Revit and Robot contexts read their host object from
        /// the first entry of applications.
        /// </summary>
        public void SetSourceContext(API.Steel.ESteelConnectionContext context, params object[] applications)
        {
            SetContext(true, context, applications);
        }

        public void SetDestContext(API.Steel.ESteelConnectionContext context, params object[] applications)
        {
            SetContext(false, context, applications);
        }

        /// <summary>
        /// Returns the cached API when present; otherwise loads the standard extension of that
        /// name, creates it in a new context and keeps the command's reply if it implements
        /// ISteelConnection, else returns null.
        /// </summary>
        public API.Steel.ISteelConnection GetAPI(string module)
        {
            if (m_ExtensionsAPI.ContainsKey(module))
                return m_ExtensionsAPI[module];
            #region Extension execution

            REXEnvironment environment = new REXEnvironment(REXConst.ENG_DedicatedVersionName);

            REXContext CEcontext = new REXContext();
            REXContext.Set(ref CEcontext, ref REXController.m_Context);

            // The run context name matches the command name sent to the extension below.
            REXController.SetRunContext(ref CEcontext, "APIInterface");
            REXApplicationInstance instance = REXAccessibility.LoadStandardExtension(module);

            // The command is sent only after Create succeeds on the new context.
            if (instance != null && instance.Extension.Create(ref CEcontext))
            {
                REXCommand command = new REXCommand(REXCommandType.DirectInterface, "APIInterface");

                // The reply to the direct-interface command must be the module's connection API;
                // any other object leaves api null and nothing is cached.
                object apiObject = instance.Extension.Command(ref command);

                API.Steel.ISteelConnection api = null;

                api = apiObject as API.Steel.ISteelConnection;
                if (api != null)
                {
                    m_ExtensionsAPI.Add(module, api);
                    api.SetContentConverter(m_ContentConverter);

                    return api;
                }
                
            }
            #endregion Extension execution
            return null;
        }

        /// <summary>
        /// Returns the object produced by Execute in the destination context, or null; result names
        /// the stage that stopped the export.
        /// </summary>
        public object Export(object connection, out EConnectionExportResult result)
        {
            // Starts as Ok and is overwritten only by the stage that fails.
            result = EConnectionExportResult.Ok;
            string module;
            // module names the extension that owns the connection, for example DSteelConnColumnB
            // for a Robot pinned column base.
            if (IsRexSourceConnection(connection, out module))
            {
                var sourceAPI = GetAPI(module);
                if (sourceAPI != null)
                {
                    #region Get connection data from source RexElement

                    // The API object is shared by both contexts, so it is switched to the source
                    // context before the selection is set.
                    sourceAPI.SetContext(m_SourceContext.ContextType);
                    sourceAPI.SetSelection(new object[] { connection }, false);

                    if (sourceAPI.ReadConnectionFromSelection())
                    {  
                        var elements = sourceAPI.GetConnectionElements();
                        var obj = sourceAPI.GetConnectionData();

                        #endregion Get connection data from source RexElement
                        
                        #region Map elements from Source Context on Destination Context
                        // A null or empty result here stops the export before anything is created
                        // in the destination.
                        var destElements = m_ElementMapper.MapElements(m_SourceContext.ContextType, m_DestContext.ContextType, elements);
                        #endregion Map elements from Source Context on Destination Context

                        if (destElements == null || destElements.Length == 0)
                        {
                            result = EConnectionExportResult.FailedToMapElements;
                            return null;
                        }
                        // Same module name, so this returns the cached instance used for reading;
                        // the calls below switch it to the destination context.
                        var destAPI = GetAPI(module);

                        #region Set API for new element
                        destAPI.SetContext(m_DestContext.ContextType);
                        destAPI.SetSelection(destElements, true);

                        if (destAPI.CreateConnectionOnSelection())
                        {
                            // The data read from the source is applied before Execute; a null from
                            // Execute is reported as FailedToSetDataToConnection and still
                            // returned.
                            destAPI.SetConnectionData(obj);

                            var ret = destAPI.Execute();

                            if (ret == null)
                                result = EConnectionExportResult.FailedToSetDataToConnection;

                            return ret;
                        }
                        else
                            result = EConnectionExportResult.FailedToCreateConnection;
                        #endregion Set API for new element
                    }
                    else
                        result = EConnectionExportResult.FailedToReadConnection;
                }
                else
                    result = EConnectionExportResult.FailedToLaunchModule;
            }
            else
                result = EConnectionExportResult.ObjectNotRexConnection;

            return null;
        }

        /// <summary>
        /// Delegates to the source context; with no source context set, reports false and an empty
        /// module name.
        /// </summary>
        public bool IsRexSourceConnection(object element, out string module)
        {
            if (m_SourceContext != null)
                return m_SourceContext.IsRexConnection(element, out module);
            else
            {
                module = "";
                return false;
            }
        }
        /// <summary>
        /// Same check against the destination context; Export does not use it.
        /// </summary>
        public bool IsRexDestConnection(object element, out string module)
        {
            if (m_DestContext != null)
                return m_DestContext.IsRexConnection(element, out module);
            else
            {
                module = "";
                return false;
            }
        }
        #region privates

        /// <summary>
        /// Replaces any context already set for that side; an unhandled kind stores null there.
        /// </summary>
        private void SetContext(bool source, API.Steel.ESteelConnectionContext context, params object[] applications)
        {

            

            // The params array is copied into a new list that the context keeps.
            REXSteelConnectionContext conn = CreateContext(context, new List<object>(applications));

            if (source)
                m_SourceContext = conn;  
            else
                m_DestContext = conn;
        }

        /// <summary>
        /// Chooses the context subclass by kind; any other kind yields null.
        /// </summary>
        private REXSteelConnectionContext CreateContext(API.Steel.ESteelConnectionContext context, List<object> applications)
        {
            switch (context)
            {
                case API.Steel.ESteelConnectionContext.SOLRADEX:
                    return new REXSteelConnectionContext_SOLRADEX(applications);
                case API.Steel.ESteelConnectionContext.Revit:
                    return new REXSteelConnectionContext_Revit(applications);
                case API.Steel.ESteelConnectionContext.Robot:
                    return new REXSteelConnectionContext_Robot(applications);
                default:
                    return null;
            }
        }
        #endregion privates

        #region internal classes
        /// <summary>
        /// Holds the context kind and the host application objects; the base IsRexConnection
        /// recognises nothing, so only subclasses that override it report connections.
        /// </summary>
        private abstract class REXSteelConnectionContext
        {
            /// <summary>
            /// Overwritten by the constructor, so each subclass carries the kind it passes to base.
            /// </summary>
            private API.Steel.ESteelConnectionContext m_ContextType = API.Steel.ESteelConnectionContext.Revit;
            private List<object> m_Applications = null;

            public API.Steel.ESteelConnectionContext ContextType
            {
                get
                {
                    return m_ContextType;
                }
                set
                {
                    m_ContextType = value;
                }
            }
            public List<object> Applications
            {
                get
                {
                    return m_Applications;
                }
                set
                {
                    m_Applications = value;
                }
            }

            public REXSteelConnectionContext(API.Steel.ESteelConnectionContext contextType, List<object> applications)
            {
                m_Applications = applications;
                m_ContextType = contextType;
            }

            public virtual bool IsRexConnection(object element, out string module)
            {
                module = "";
                return false;
            }
        }

        /// <summary>
        /// Recognises Revit structural connection family instances that carry extension ids.
        /// </summary>
        private class REXSteelConnectionContext_Revit : REXSteelConnectionContext
        {
            private REX.Common.Revit.Parameters.REXBaseParameters m_BaseParameters;

            private Autodesk.Revit.UI.ExternalCommandData CommandData
            {
                get
                {
                    // Null unless the first application entry is an ExternalCommandData; the
                    // constructor and GetElement both read the application through it.
                    return Applications[0] as Autodesk.Revit.UI.ExternalCommandData;
                }
            }

            public REXSteelConnectionContext_Revit(List<object> applications)
                : 
                base(API.Steel.ESteelConnectionContext.Revit, applications)
            {
                m_BaseParameters = new Revit.Parameters.REXBaseParameters();
                // GetName is given as the name callback and always returns an empty string.
                m_BaseParameters.Setup(CommandData.Application.Application, GetName);
            }

            public string GetName(REXExtensionNameContext nameContext)
            {
                return "";
            }

            /// <summary>
            /// Accepts a Revit Element or an int element id; true only for a FamilyInstance in the
            /// structural connections category with at least one extension id, the first of which
            /// becomes the module.
            /// </summary>
            public override bool IsRexConnection(object element, out string module)
            {
                Autodesk.Revit.DB.Element element1 = GetElement(element);

                if (element1 != null)
                {
                    var inst = element1 as Autodesk.Revit.DB.FamilyInstance;
                    if (inst != null)
                    {
                        if (inst.Category.Id.IntegerValue == (int)Autodesk.Revit.DB.BuiltInCategory.OST_StructConnections)
                        {
                            List<Autodesk.Revit.DB.Element> elements = new List<Autodesk.Revit.DB.Element>();
                            // ret holds the extension ids found on the element; elements is filled
                            // by reference and not read afterwards here.
                            var ret = m_BaseParameters.GetExtensionsIdFromElement(element1, ref elements);

                            if (ret.Count > 0)
                            {
                                module = ret[0];
                                return true;
                            }
                        }
                    }
                }

                module = "";

                return false;
            }

            /// <summary>
            /// An Element is returned as is; any other object is unboxed as an int id and looked up
            /// in the active document.
            /// </summary>
            private Autodesk.Revit.DB.Element GetElement(object element)
            {
                Autodesk.Revit.DB.Element me = element as Autodesk.Revit.DB.Element;

                if (me != null)
                    return me;

                var id = (int)element;

                Autodesk.Revit.DB.ElementId eid = new Autodesk.Revit.DB.ElementId(id);

                me = CommandData.Application.ActiveUIDocument.Document.get_Element(eid);

                return me;
            }
        }

        /// <summary>
        /// Recognises Robot knee and column-base joints and maps them to the two module names.
        /// </summary>
        private class REXSteelConnectionContext_Robot : REXSteelConnectionContext
        {
            public RobotOM.RobotApplication RobotApp
            {
                get
                {
                    // The first application entry is expected to be the RobotApplication.
                    return (Applications[0] as RobotOM.RobotApplication);
                }
            }

            public REXSteelConnectionContext_Robot(List<object> applications)
                : 
                base(API.Steel.ESteelConnectionContext.Robot, applications)
            {

            }

            /// <summary>
            /// A joint connection object is returned as is; any other object is unboxed as an int
            /// id and looked up in the project's connections.
            /// </summary>
            private RobotOM.IRJointConnection GetElement(object element)
            {
                RobotOM.IRJointConnection ce = element as RobotOM.IRJointConnection;
              
                if (ce != null)
                    return ce;

                var id = (int)element;

                ce  = RobotApp.Project.Connections.Get(id);


                return ce;
            }

            /// <summary>
            /// For example, an RJointKnee of type I_JKT_Type2 yields DSteelConnB2CEP, and a pinned
            /// or fixed column base yields DSteelConnColumnB; anything else reports false with an
            /// empty module.
            /// </summary>
            public override bool IsRexConnection(object element, out string module)
            {
                RobotOM.IRJointConnection connection = GetElement(element);

                if (connection != null)
                {
                    var knee = connection as RobotOM.RJointKnee;
                    if (knee != null)
                    {
                        // Only knee types 1 and 2 belong to the knee module; other knees go on to
                        // the column-base checks.
                        if (knee.KneeType == RobotOM.IRJointKneeType.I_JKT_Type1 || knee.KneeType == RobotOM.IRJointKneeType.I_JKT_Type2)
                        {
                            module = REXConnectionModules.DSteelConnB2CEP;
                            return true;
                        }
                    }
                    var pinnedColumn = connection as RobotOM.RJointPinnedColumnBase;

                    if (pinnedColumn != null)
                    {
                        module = REXConnectionModules.DSteelConnColumnB;
                        return true;
                    }
                
                    var fixedColumn = connection as RobotOM.RJointFixedColumnBase;

                    if (fixedColumn != null)
                    {
                        module = REXConnectionModules.DSteelConnColumnB;
                        return true;
                    }

                }

                module = "";
                return false;
            }

        }

        /// <summary>
        /// Integration with SOLRADEX
        /// </summary>
        private class REXSteelConnectionContext_SOLRADEX : REXSteelConnectionContext
        {
            /// <summary>
            /// Has no override, so SOLRADEX as a source never reports a connection.
            /// </summary>
            public REXSteelConnectionContext_SOLRADEX(List<object> applications)
                : base(API.Steel.ESteelConnectionContext.SOLRADEX, applications)
            {
            }

        }
        #endregion internal classes
    }
}

/*
 * Gives an extension access to a Revit host. Lifecycle calls forward to a REXRevitContextAccess,
 * which Initialize creates only when the context product is the Revit interface. Command data, the
 * element set and the message are each looked up by a named key, then a numeric key, then by
 * position in the older object or data array. The Revit application, document and selection
 * accessors all derive from the command data and return null when a step is missing or throws. The
 * class also compares the running build string with a given one and exposes the parameters held by
 * a proxy that the context access creates.
 */
using System;
using Logging;
using System.Collections.Generic;
using Autodesk.REX.Common;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.UI.Selection;

namespace REX.Common
{
    public class REXRevitAccess : IREXExtensionAccess, IREXExtensionAccess2
    {
        private REXRevitContextAccess ContextAccess;
        private REXApplication AppVal;
        private REXExtension ExtensionVal;
        /// <summary>
        /// Defaults to true. REXRevitContextAccess.Create may overwrite it from the extension
        /// settings, and it decides whether a parameters proxy exists.
        /// </summary>
        public bool UsingParameters = true;
        private List<int> hideDialogIds = new List<int>();
        public bool AutoSelectionRestore = false;

        /// <summary>
        /// Build strings in digits_digits form, as parsed by CompareVersion. v2008_SP3 and
        /// v2008_SP4 hold the same string, so they compare Equal. v2009_A is the literal that
        /// CompareVersions replaces with v2009_A2.
        /// </summary>
        public class Versions
        {
            public const string v2008 = "20070410_1700";
            public const string v2008_SP1 = "20070607_1700";
            public const string v2008_SP2 = "20070810_1700";
            public const string v2008_SP3 = "20071109_2345";
            public const string v2008_SP4 = "20071109_2345";
            public const string v2009_A = "Development Build";
            public const string v2009_A2 = "20071210_0209";
        }

        public REXRevitAccess(REXApplication App)
        {
            AppVal = App;
        }

        /// <summary>
        /// Must precede the other lifecycle calls for a Revit product, because Update, Destroy and
        /// Event dereference ContextAccess whenever the product is Revit.
        /// </summary>
        public void Initialize()
        {
            ExtensionVal = AppVal.ThisExtension;
            if (AppVal.Context2.Product.Type == REXInterfaceType.RevitInterface)
            {
                ContextAccess = new REXRevitContextAccess(this);
                ContextAccess.Initialize();
            }
        }

        /// <summary>
        /// Non-Revit products succeed without doing any work; failures in the context access are
        /// logged and reported as false.
        /// </summary>
        public bool Create()
        {
            try
            {
                REXExtension Ext = AppVal.GetExtension();
                if (AppVal.Context2.Product.Type == REXInterfaceType.RevitInterface)
                    return ContextAccess.Create();
                return true;
            }
            catch (Exception Exc)
            {
                Logger.BeginEntry("");
                Logger.Log(Logger.LogSeverity.Error, "Error create REXRevitAccess (REX Parameters)!", Exc);
                return false;
            }
        }

        public void Update()
        {
            if (AppVal.Context2.Product.Type == REXInterfaceType.RevitInterface)
                ContextAccess.Update();
        }

        public bool Destroy()
        {
            if (AppVal.Context2.Product.Type == REXInterfaceType.RevitInterface)
                return ContextAccess.Destroy();
            return true;
        }

        /// <summary>
        /// Unlike Create and Destroy, a non-Revit product yields false here.
        /// </summary>
        public bool Event(REXAccess.REXAccessEvent Ev)
        {
            if (AppVal.Context2.Product.Type == REXInterfaceType.RevitInterface)
                return ContextAccess.Event(Ev);
            return false;
        }

        /// <summary>
        /// Looks up the "ExternalCommandData" key first, then the "0" key, then element 0 of the
        /// older object array. A failed cast ends the search in the catch, so a "0" entry holding
        /// another type returns null without trying the array.
        /// </summary>
        public ExternalCommandData CommandData()
        {
            try
            {
                object ProdObj = null;
                if (AppVal.ContextProduct2.Objects.TryGetValue("ExternalCommandData", out ProdObj))
                    return (ExternalCommandData)ProdObj;
                if (AppVal.ContextProduct2.Objects.TryGetValue("0", out ProdObj))
                    return (ExternalCommandData)ProdObj;
                if (AppVal.ContextProduct.Objects != null && AppVal.ContextProduct.Objects.Length > 0)
                    return (ExternalCommandData)AppVal.ContextProduct.Objects[0];
            }
            catch
            {
            }
            return null;
        }

        /// <summary>
        /// Same scheme as CommandData, using the "Elements" key, the "1" key and element 1, which
        /// needs at least two array entries.
        /// </summary>
        public ElementSet Elements()
        {
            try
            {
                object ProdObj = null;
                if (AppVal.ContextProduct2.Objects.TryGetValue("Elements", out ProdObj))
                    return (ElementSet)ProdObj;
                if (AppVal.ContextProduct2.Objects.TryGetValue("1", out ProdObj))
                    return (ElementSet)ProdObj;
                if (AppVal.ContextProduct.Objects != null && AppVal.ContextProduct.Objects.Length > 1)
                    return (ElementSet)AppVal.ContextProduct.Objects[1];
            }
            catch
            {
            }
            return null;
        }

        /// <summary>
        /// Same scheme, using "Message", "0" and the first data string. It returns an empty string
        /// rather than null when nothing is found or a cast fails.
        /// </summary>
        public string Message()
        {
            try
            {
                object ProdObj = null;
                if (AppVal.ContextProduct2.Objects.TryGetValue("Message", out ProdObj))
                    return (string)ProdObj;
                if (AppVal.ContextProduct2.Objects.TryGetValue("0", out ProdObj))
                    return (string)ProdObj;
                if (AppVal.ContextProduct.Data != null && AppVal.ContextProduct.Data.Length > 0)
                    return AppVal.ContextProduct.Data[0];
            }
            catch
            {
            }
            return "";
        }

        /// <summary>
        /// Compares the sub-product name reported for Application(); IsArchitecture and IsMEP
        /// differ only in the string they expect.
        /// </summary>
        public bool IsStructure
        {
            get
            {
                REXContext RobCon = AppVal.Context2;
                return (REXDirectRevitAccess.GetRevitSubName(Application()) == "Structure");
            }
        }

        public bool IsArchitecture
        {
            get
            {
                REXContext RobCon = AppVal.Context2;
                return (REXDirectRevitAccess.GetRevitSubName(Application()) == "Architecture");
            }
        }

        public bool IsMEP
        {
            get
            {
                REXContext RobCon = AppVal.Context2;
                return (REXDirectRevitAccess.GetRevitSubName(Application()) == "MEP");
            }
        }

        /// <summary>
        /// Splits on '_' and needs exactly two parts, each parsing as an int, so "20070607_1700"
        /// gives 20070607 and 1700. Any other shape, or a part beyond int range, returns false.
        /// </summary>
        private bool CompareVersion(string a, out int a1, out int a2)
        {
            a1 = -1;
            a2 = -1;
            string[] aa = a.Split('_');
            if (aa.Length != 2)
                return false;
            if (!int.TryParse(aa[0], out a1))
                return false;
            if (!int.TryParse(aa[1], out a2))
                return false;
            return true;
        }

        public enum CompareVersionsResult
        {
            Unknown,
            Lesser,
            Equal,
            Greater,
            Error
        }

        /// <summary>
        /// Compares the given build string with the running application's VersionBuild and reports
        /// how the given one relates to it. With Version "20070410_1700" against a running
        /// "20070607_1700", the first parts differ and 20070410 &lt; 20070607, so the result is
        /// Lesser. Unknown means no application was found, and Error means either string failed to
        /// parse.
        /// </summary>
        public CompareVersionsResult CompareVersions(string Version)
        {
            Autodesk.Revit.ApplicationServices.Application Application = this.Application();
            if (Application != null)
            {
                string v1 = Application.VersionBuild;
                // A development build is treated as v2009_A2 so it can still be parsed and
                // ordered.
                if (v1 == "Development Build")
                    v1 = Versions.v2009_A2;
                if (v1 == Version)
                    return CompareVersionsResult.Equal;
                int[] v1a;
                int[] v1b;
                int[] v2a = new int[2];
                int[] v2b = new int[2];
                // v1a and v1b alias the newly allocated arrays, so the out arguments write
                // straight into their slots. Index 0 holds the argument's parts and index 1 the
                // running build's.
                v1a = v2a;
                v1b = v2b;
                if (!CompareVersion(Version, out v1a[0], out v1b[0]))
                    return CompareVersionsResult.Error;
                if (!CompareVersion(v1, out v1a[1], out v1b[1]))
                    return CompareVersionsResult.Error;
                if (v1a[0] == v1a[1])
                {
                    if (v1b[0] == v1b[1])
                        return CompareVersionsResult.Equal;
                    if (v1b[0] < v1b[1])
                        return CompareVersionsResult.Lesser;
                    return CompareVersionsResult.Greater;

                }
                if (v1a[0] < v1a[1])
                    return CompareVersionsResult.Lesser;
                return CompareVersionsResult.Greater;
            }
            return CompareVersionsResult.Unknown;
        }

        /// <summary>
        /// Goes through CommandData, so null is returned when no command data is available.
        /// </summary>
        public Autodesk.Revit.ApplicationServices.Application Application()
        {
            try
            {
                ExternalCommandData Comm = CommandData();
                if (Comm != null)
                    return Comm.Application.Application;
            }
            catch
            {
            }
            return null;
        }

        public UIApplication UIApplication
        {
            get
            {
                try
                {
                    ExternalCommandData Comm = CommandData();
                    if (Comm != null)
                        return Comm.Application;
                }
                catch
                {
                }
                return null;
            }
        }

        public UIDocument ActiveUIDocument
        {
            get
            {
                try
                {
                    ExternalCommandData Comm = CommandData();
                    if (Comm != null)
                        return Comm.Application.ActiveUIDocument;
                }
                catch
                {
                }
                return null;
            }

        }

        /// <summary>
        /// With no active UI document the dereference throws, and the catch turns that into null.
        /// </summary>
        public Document ActiveDocument
        {
            get
            {
                try
                {
                    ExternalCommandData Comm = CommandData();
                    if (Comm != null)
                        return Comm.Application.ActiveUIDocument.Document;
                }
                catch
                {
                }
                return null;
            }
        }

        /// <summary>
        /// Null when there is no command data or no active UI document.
        /// </summary>
        public Selection Selection
        {
            get
            {
                try
                {
                    ExternalCommandData Comm = CommandData();
                    if (Comm != null)
                    {
                        UIDocument uiDoc = ActiveUIDocument;
                        if (uiDoc != null)
                            return uiDoc.Selection;
                    }
                }
                catch
                {
                }
                return null;
            }
        }

        /// <summary>
        /// Set by REXRevitContextAccess: created in its Initialize when UsingParameters is true,
        /// and cleared in its Create when parameters are off. Parameters, SetupParameters and
        /// HandleRegionalSettingsChanged dereference it without a null check.
        /// </summary>
        internal REX.Common.Revit.Parameters.REXParametersProxy parametersProxy;
        public REX.Common.Revit.Parameters.REXParameters Parameters
        {
            get
            {
                return parametersProxy.Parameters;
            }
        }
        internal bool SetupParameters()
        {
            return parametersProxy.Parameters.Setup(AppVal.GetExtension());
        }
        internal bool HandleRegionalSettingsChanged()
        {
            return parametersProxy.Parameters.RegionalSettingsChanged();
        }
        public REXExtension ThisExtension
        {
            get
            {
                return ExtensionVal;
            }
            set
            {
                ExtensionVal = value;
            }
        }

        public REXApplication ThisApplication
        {
            get
            {
                return AppVal;
            }
        }

        public REXContext ThisContext
        {
            get
            {
                return AppVal.Context2;
            }
        }
    }
}

/*
 * Static helpers that read and write named entries on a REXContext. Run context, template path and
 * parent windows go into Extension.References, while product name, sub-names, version and other
 * product values go into Product.Data. Every setter overwrites an existing key and inserts a
 * missing one. GetProductData resolves a value through a chain of keys qualified by sub-name and
 * product name, falling back to the bare key, and SetProductData writes under the most qualified
 * key. The remaining members find product bitmaps, send commands to an application while
 * swallowing exceptions, and lazily create one shared IREXLocalCommon instance.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime;
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
	public static class REXController
    {
        /// <summary>
        /// Shared by every caller in the process. It stays null until GetREXLocalCommon succeeds,
        /// and a failed attempt leaves it null so the next call tries again.
        /// </summary>
        private static IREXLocalCommon LocalCommon = null;

        /// <summary>
        /// Writes Name under "REX_RunContext". The key check replaces an existing entry instead of
        /// adding it a second time.
        /// </summary>
        public static void SetRunContext(ref REXContext Context, string Name)
        {
            if (Context.Extension.References.ContainsKey("REX_RunContext"))
                Context.Extension.References["REX_RunContext"] = Name;
            else
                Context.Extension.References.Add("REX_RunContext", Name);
        }

        /// <summary>
        /// Uses the same key as SetRunContext, so whichever of the two runs last decides the value,
        /// here the text form of the product type.
        /// </summary>
        public static void SetAPIRunContext(ref REXContext Context)
        {
            if (Context.Extension.References.ContainsKey("REX_RunContext"))
                Context.Extension.References["REX_RunContext"] = Context.Product.Type.ToString();
            else
                Context.Extension.References.Add("REX_RunContext", Context.Product.Type.ToString());
        }

        /// <summary>
        /// Gives an empty string when no path was stored. A stored value that is not a string makes
        /// the cast throw.
        /// </summary>
        public static string GetTemplatePath(ref REXContext Context)
        {
            if (Context.Extension.References.ContainsKey("REX_TemplatePath"))
                return (string)Context.Extension.References["REX_TemplatePath"];
            return "";
        }

        /// <summary>
        /// This overload and the IntPtr overload share the "REX_Parent" key, so the stored object
        /// is either a window wrapper or a raw handle depending on which ran last. Readers must
        /// test for both.
        /// </summary>
        public static void SetParent(REXContext Context, System.Windows.Forms.IWin32Window ParentWindow)
        {
            if (Context.Extension.References.ContainsKey("REX_Parent"))
                Context.Extension.References["REX_Parent"] = ParentWindow;
            else
                Context.Extension.References.Add("REX_Parent", ParentWindow);
        }
        
        /// <summary>
        /// Same pattern as SetParent, but under "REX_ParentCurrent".
        /// </summary>
        public static void SetParentCurrent(REXContext Context, System.Windows.Forms.IWin32Window ParentWindow)
        {
            if (Context.Extension.References.ContainsKey("REX_ParentCurrent"))
                Context.Extension.References["REX_ParentCurrent"] = ParentWindow;
            else
                Context.Extension.References.Add("REX_ParentCurrent", ParentWindow);
        }
        
        public static void SetParent(REXContext Context, IntPtr ParentWindow)
        {
            if (Context.Extension.References.ContainsKey("REX_Parent"))
                Context.Extension.References["REX_Parent"] = ParentWindow;
            else
                Context.Extension.References.Add("REX_Parent", ParentWindow);
        }
        
        public static void SetParentCurrent(REXContext Context, IntPtr ParentWindow)
        {
            if (Context.Extension.References.ContainsKey("REX_ParentCurrent"))
                Context.Extension.References["REX_ParentCurrent"] = ParentWindow;
            else
                Context.Extension.References.Add("REX_ParentCurrent", ParentWindow);
        }
        
		public static void SetTemplatePath(ref REXContext Context, string TemplatePath)
		{
			if (Context.Extension.References.ContainsKey("REX_TemplatePath"))
				Context.Extension.References["REX_TemplatePath"] = TemplatePath;
            else
				Context.Extension.References.Add("REX_TemplatePath", TemplatePath);
		}
		
        /// <summary>
        /// Falls back to the product type's text when the entry is absent or empty. For example,
        /// with no "REX_ProductName" and Type X the result is "X". This means the name used by
        /// GetProductData and SetProductData is empty only if the type's text is.
        /// </summary>
        public static string GetProductName(ref REXContext Context)
        {
            string ProductName = "";
            if (Context.Product.Data.ContainsKey("REX_ProductName"))
                ProductName = Context.Product.Data["REX_ProductName"];
            if (ProductName == "")
                ProductName = Context.Product.Type.ToString();
            return ProductName;
        }

        public static void SetProductName(ref REXContext Context, string ProductName)
        {
            if (Context.Product.Data.ContainsKey("REX_ProductName"))
                Context.Product.Data["REX_ProductName"] = ProductName;
            else
                Context.Product.Data.Add("REX_ProductName", ProductName);
        }

        /// <summary>
        /// Gives "" when unset. GetProductData then substitutes the default sub-name, but
        /// SetProductData does not.
        /// </summary>
        public static string GetProductSubName(ref REXContext Context)
        {
            string ProductSubName = "";
            if (Context.Product.Data.ContainsKey("REX_ProductSubName"))
                ProductSubName = Context.Product.Data["REX_ProductSubName"];
            return ProductSubName;
        }

        public static void SetProductSubName(ref REXContext Context, string ProductSubName)
        {
            if (Context.Product.Data.ContainsKey("REX_ProductSubName"))
                Context.Product.Data["REX_ProductSubName"] = ProductSubName;
            else
                Context.Product.Data.Add("REX_ProductSubName", ProductSubName);
        }

        /// <summary>
        /// Consulted only by GetProductData, and only when the sub-name itself is empty.
        /// </summary>
        public static string GetProductSubNameDefault(ref REXContext Context)
        {
            string ProductSubName = "";
            if (Context.Product.Data.ContainsKey("REX_ProductSubNameDefault"))
                ProductSubName = Context.Product.Data["REX_ProductSubNameDefault"];
            return ProductSubName;
        }

        public static void SetProductSubNameDefault(ref REXContext Context, string ProductSubNameDefault)
        {
            if (Context.Product.Data.ContainsKey("REX_ProductSubNameDefault"))
                Context.Product.Data["REX_ProductSubNameDefault"] = ProductSubNameDefault;
            else
                Context.Product.Data.Add("REX_ProductSubNameDefault", ProductSubNameDefault);
        }
        
        /// <summary>
        /// VersionName is a field on Product, not a Data entry. GetREXLocalCommon passes it to
        /// assembly resolution.
        /// </summary>
        public static string GetProductVersionName(ref REXContext Context)
        {
            return Context.Product.VersionName;
        }

        public static void SetProductVersionName(ref REXContext Context, string ProductVersionName)
        {
            Context.Product.VersionName = ProductVersionName;
        }

        /// <summary>
        /// This key has no "REX_" prefix, unlike the other Product.Data keys here.
        /// </summary>
        public static string GetProductVersion(ref REXContext Context)
        {
            string ProductVersion = "";
            if (Context.Product.Data.ContainsKey("ProductVersion"))
                ProductVersion = Context.Product.Data["ProductVersion"];
            return ProductVersion;
        }

        public static void SetProductVersion(ref REXContext Context, string ProductVersion)
        {
            if (Context.Product.Data.ContainsKey("ProductVersion"))
                Context.Product.Data["ProductVersion"] = ProductVersion;
            else
                Context.Product.Data.Add("ProductVersion", ProductVersion);

        }

        /// <summary>
        /// Goes through the qualified lookup, so a product- or sub-name-specific URL overrides the
        /// plain "REX_URL".
        /// </summary>
        public static string GetProductURL(ref REXContext Context)
        {
            return GetProductData(ref Context, "REX_URL");
        }
        
        public static void SetProductURL(ref REXContext Context, string URL)
        {
            SetProductData(ref Context, "REX_URL", URL);
        }

        public static string GetProductFeedbackURL(ref REXContext Context)
        {
            return GetProductData(ref Context, "REX_FeedbackURL");
        }

        public static void SetProductFeedbackURL(ref REXContext Context, string URL)
        {
            SetProductData(ref Context, "REX_FeedbackURL", URL);
        }

        /// <summary>
        /// Builds candidate keys from most to least specific and returns the first non-empty value,
        /// or "" if none has one. Example: DataName "REX_URL", name "P", sub-name "" and default
        /// "S" give "REX_URL.S", then "REX_URL.P.S", then "REX_URL.P", then "REX_URL".
        /// </summary>
        public static string GetProductData(ref REXContext Context, string DataName)
        {
            string ProductName = GetProductName(ref Context);
            string ProductSubName = GetProductSubName(ref Context);
            string Data = "";

            List<string> Names = new List<string>();
            if (ProductSubName == "" && Context.Product.Data.ContainsKey("REX_ProductSubNameDefault"))
                ProductSubName = Context.Product.Data["REX_ProductSubNameDefault"];
            if (ProductSubName != "")
            {
                Names.Add(DataName + "." + ProductSubName);
                if (ProductName != "")
                    Names.Add(DataName + "." + ProductName + "." + ProductSubName);
            }
            if (ProductName != "")
                Names.Add(DataName + "." + ProductName);
            Names.Add(DataName);

            // A key that exists with an empty value does not stop the search. Data is then
            // overwritten by the next key that is found.
            foreach (string Name in Names)
            {
                if (Context.Product.Data.ContainsKey(Name))
                    Data = Context.Product.Data[Name];
                if (!string.IsNullOrEmpty(Data))
                    break;
            }

            return Data;
        }

        /// <summary>
        /// Appends product name then sub-name. For "REX_URL" with "P" and "S" this writes
        /// "REX_URL.P.S", which GetProductData checks only after "REX_URL.S". With an empty
        /// sub-name it writes "REX_URL.P", and the default sub-name is ignored.
        /// </summary>
        public static void SetProductData(ref REXContext Context, string DataName, string DataValue)
        {
            string ProductName = GetProductName(ref Context);
            string ProductSubName = GetProductSubName(ref Context);

            if (ProductName != "")
                DataName = DataName + "." + ProductName;
            
            if (ProductSubName != "")
                DataName = DataName + "." + ProductSubName;
            
            if (Context.Product.Data.ContainsKey(DataName))
                Context.Product.Data[DataName] = DataValue;
            else
                Context.Product.Data.Add(DataName, DataValue);
        }

        /// <summary>
        /// When the requested interface type differs from the context's product and is neither
        /// Extension nor None, a fresh context of that type is loaded through Env. This makes the
        /// bitmap keys and the product folder come from that product. Otherwise the given context
        /// is used as is.
        /// </summary>
        public static string GetProductBitmapFullPath(REXContext Context, REXEnvironment Env, REXInterfaceType IntType, bool Small)
        {
            REXContext tContext;
            if (Context.Product.Type != IntType && IntType != REXInterfaceType.REXInterfaceExtension && IntType != REXInterfaceType.REXInterfaceNone)
            {
                tContext = new REXContext();
                tContext.Product.Type = IntType;
                Env.LoadProduct(ref tContext);
            }
            else
            {
                tContext = Context;
            }

            // Файл иконки
            string BitmapFile = GetProductData(ref tContext, Small ? "REX_Bitmap_16" : "REX_Bitmap_32");
            // Returns null when no bitmap key resolves or the combined file does not exist.
            if (!string.IsNullOrEmpty(BitmapFile))
            {
                string FullPath = System.IO.Path.Combine(Env.GetPath(REXEnvironment.PathType.EnvironmentProduct, tContext.Product.Type.ToString()), BitmapFile);
                if (System.IO.File.Exists(FullPath))
                    return FullPath;
            }

            return null;
        }

        /// <summary>
        /// Passes the context's own type, so no separate product is loaded.
        /// </summary>
        public static string GetProductBitmapFullPath(REXContext Context, REXEnvironment Env, bool Small)
        {
            return GetProductBitmapFullPath(Context, Env, Context.Product.Type, Small);
        }

        /// <summary>
        /// Sends a query command named "APIInterface". A null application, a null answer and any
        /// exception all yield null.
        /// </summary>
        public static object QueryAPIObject(IREXApplication2 App)
        {
            try
            {
                if (App == null)
                    return null;
                REXCommand Cmd = new REXCommand(REXCommandType.REXCommandQuery, "APIInterface");
                object obj = App.Command(ref Cmd);
                if (obj != null)
                    return obj;
            }
            catch
            {
            }
            return null;
        }
        
		/// <summary>
		/// Returns whatever the run command returns. A null application or any exception yields
		/// null.
		/// </summary>
		public static object CommandRun(IREXApplication2 App)
		{
            try
			{
				if (App == null)
					return null;
				REXCommand Cmd = new REXCommand(REXCommandType.REXCommandRun);
				return App.Command(ref Cmd);
			}
			catch
			{
			}
			return null;
		}

        /// <summary>
        /// On first success, resolves the "REX.Foundation" assembly for the context's version name
        /// and creates "REX.Common.REXLocalCommon" by name. Later calls return the cached object
        /// whatever context they pass. Resolution, creation or cast failures are swallowed and give
        /// null.
        /// </summary>
        public static IREXLocalCommon GetREXLocalCommon(ref REXContext context)
        {
            if (LocalCommon == null)
            {
                try
                {
                    string VersionName = GetProductVersionName(ref context);

                    System.Reflection.Assembly ass = REXAssemblies.Resolve(null, new ResolveEventArgs("REX.Foundation, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null"), VersionName, System.Reflection.Assembly.GetExecutingAssembly());
                    LocalCommon = (IREXLocalCommon)ass.CreateInstance("REX.Common.REXLocalCommon");
                }
                catch
                {
                }
            }
            return LocalCommon;
        }
	}
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Reflection;

using Autodesk.REX.Common;

namespace REX.Common
{
  /// <summary>
  /// Helpfull functions for REX RUN mode
  /// </summary>
  static public class REXController
  {
    /// <summary>
    /// Cached after the first successful lookup in GetREXLocalCommon and shared by every caller for
    /// the life of the process, whatever context later calls pass in.
    /// </summary>
    static Autodesk.REX.Common.IREXLocalCommon localCommon = null;
    /// <summary>
    /// The context of the current run: the last one an application was created with.
    /// </summary>
    static public Autodesk.REX.Common.REXContext m_Context = new Autodesk.REX.Common.REXContext();
    /// <summary>
    /// Set context for processing REX 
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="Name"></param>
    static public void SetRunContext(ref Autodesk.REX.Common.REXContext Context, string Name)
    {
      // Upsert: overwrite when the key exists, otherwise add, so repeated calls never throw on a
      // duplicate key. The same pattern is used by every setter below.
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefRunContext))
      {
        Context.Extension.References[REXConst.ENG_SystemRefRunContext] = Name;
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefRunContext, Name);
      }
    }

    /// <summary>
    /// Set api run mode
    /// </summary>
    /// <param name="Context"></param>
    static public void SetAPIRunContext(ref Autodesk.REX.Common.REXContext Context)
    {
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefRunContext))
      {
        // Stores the product type's enum name as the run context, so API mode is recorded under
        // the same key SetRunContext writes.
        Context.Extension.References[REXConst.ENG_SystemRefRunContext] = Context.Product.Type.ToString();
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefRunContext, Context.Product.Type.ToString());
      }
    }

    
    /// <summary>
    /// Get template path
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetTemplatePath(ref Autodesk.REX.Common.REXContext Context)
    {
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefTemplatePath))
      {
        // The cast assumes whoever set this key stored a string; any other object type throws
        // InvalidCastException here.
        return ((string)(Context.Extension.References[REXConst.ENG_SystemRefTemplatePath]));
      }
      // An absent key yields an empty string, never null.
      return "";
    }

    /// <summary>
    /// Set Parent win32 window reference
    /// </summary>
    /// <param name="Context"></param>
    static public void SetParent(REXContext Context, IWin32Window ParentWindow)
    {
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefParent))
      {
        // The same key may hold either an IWin32Window or an IntPtr, depending on which overload
        // ran last, so readers must handle both types.
        Context.Extension.References[REXConst.ENG_SystemRefParent] = ParentWindow;
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefParent, ParentWindow);
      }
    }
    /// <summary>
    /// Set Current Parent win32 window reference
    /// </summary>
    /// <param name="Context"></param>
    static public void SetParentCurrent(REXContext Context, IWin32Window ParentWindow)
    {
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefParentCurrent))
      {
        Context.Extension.References[REXConst.ENG_SystemRefParentCurrent] = ParentWindow;
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefParentCurrent, ParentWindow);
      }
    }
    /// <summary>
    /// Set Parent win32 window reference
    /// </summary>
    /// <param name="Context"></param>
    static public void SetParent(REXContext Context, IntPtr ParentWindow)
    {
      // This overload stores the raw handle under the same key as the IWin32Window overload,
      // replacing whichever was set before.
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefParent))
      {
        Context.Extension.References[REXConst.ENG_SystemRefParent] = ParentWindow;
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefParent, ParentWindow);
      }
    }
    /// <summary>
    /// Set Current Parent win32 window reference
    /// </summary>
    /// <param name="Context"></param>
    static public void SetParentCurrent(REXContext Context, IntPtr ParentWindow)
    {
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefParentCurrent))
      {
        Context.Extension.References[REXConst.ENG_SystemRefParentCurrent] = ParentWindow;
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefParentCurrent, ParentWindow);
      }
    }
    /// <summary>
    /// Set template path
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="TemplatePath"></param>
    static public void SetTemplatePath(ref Autodesk.REX.Common.REXContext Context, string TemplatePath)
    {
      if (Context.Extension.References.ContainsKey(REXConst.ENG_SystemRefTemplatePath))
      {
        Context.Extension.References[REXConst.ENG_SystemRefTemplatePath] = TemplatePath;
      }
      else
      {
        Context.Extension.References.Add(REXConst.ENG_SystemRefTemplatePath, TemplatePath);
      }
    }

    /// <summary>
    /// Retrurn Product Name
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductName(ref REXContext Context)
    {
      string result = "";
      // A name stored as an empty string is treated like a missing one and falls through to the
      // type fallback.
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataName))
      {
        result = Context.Product.Data[REXConst.REX_ProductDataName];
      }
      if (result == "")
      {
        // The fallback is the enum name of Product.Type, so this method never returns an empty
        // string.
        result = Context.Product.Type.ToString();
      }
      return result;
    } // GetProductName

    /// <summary>
    /// Set Product Name
    /// </summary>
    /// <param name="Context"></param>
    static public void SetProductName(ref REXContext Context, string ProductName)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataName))
      {
        Context.Product.Data[REXConst.REX_ProductDataName] = ProductName;
      }
      else
      {
        Context.Product.Data.Add(REXConst.REX_ProductDataName, ProductName);
      }
    } // SetProductName

    /// <summary>
    /// Retrurn Product SubName
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductSubName(ref REXContext Context)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataSubName))
      {
        return Context.Product.Data[REXConst.REX_ProductDataSubName];
      }
      return "";
    } // GetProductSubName

    /// <summary>
    /// Set Product SubName
    /// </summary>
    /// <param name="Context"></param>
    static public void SetProductSubName(ref REXContext Context, string ProductSubName)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataSubName))
      {
        Context.Product.Data[REXConst.REX_ProductDataSubName] = ProductSubName;
      }
      else
      {
        Context.Product.Data.Add(REXConst.REX_ProductDataSubName, ProductSubName);
      }
    } // SetProductSubName

    /// <summary>
    /// Retrurn Product SubName Default
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductSubNameDefault(ref REXContext Context)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataSubNameDefault))
      {
        return Context.Product.Data[REXConst.REX_ProductDataSubNameDefault];
      }
      return "";
    } // GetProductSubNameDefault

    /// <summary>
    /// Set Product SubName Default
    /// </summary>
    /// <param name="Context"></param>
    static public void SetProductSubNameDefault(ref REXContext Context, string ProductSubNameDefault)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataSubNameDefault))
      {
        Context.Product.Data[REXConst.REX_ProductDataSubNameDefault] = ProductSubNameDefault;
      }
      else
      {
        Context.Product.Data.Add(REXConst.REX_ProductDataSubNameDefault, ProductSubNameDefault);
      }
    } // SetProductSubNameDefault

    /// <summary>
    /// Return Version Name for products collecting license stored subscription informations
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductVersionName(ref REXContext Context)
    {
      return Context.Product.VersionName;
    }

    /// <summary>
    /// Set Version Name for products collecting license stored subscription informations
    /// </summary>
    /// <param name="Context"></param>
    static public void SetProductVersionName(ref REXContext Context, string ProductVersionName)
    {
      Context.Product.VersionName = ProductVersionName;
    } // SetProductVersionName

    /// <summary>
    /// Return Product Version informations
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductVersion(ref REXContext Context)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductVersion))
      {
        return Context.Product.Data[REXConst.REX_ProductVersion];
      }
      return "";
    } // GetProductVersion

    /// <summary>
    /// Set Product Version Informations
    /// </summary>
    /// <param name="Context"></param>
    static public void SetProductVersion(ref REXContext Context, string ProductVersion)
    {
      if (Context.Product.Data.ContainsKey(REXConst.REX_ProductVersion))
      {
        Context.Product.Data[REXConst.REX_ProductVersion] = ProductVersion;
      }
      else
      {
        Context.Product.Data.Add(REXConst.REX_ProductVersion, ProductVersion);
      }
    } // SetProductVersion

    /// <summary>
    /// Get product URL
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductURL(ref REXContext Context)
    {
      return GetProductData(ref Context, REXConst.REX_ProductDataURL);
    }

    /// <summary>
    /// Set product URL
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="URL"></param>
    static public void SetProductURL(ref REXContext Context, string URL)
    {
      SetProductData(ref Context, REXConst.REX_ProductDataURL, URL);
    }

    /// <summary>
    /// Get product feedback URL
    /// </summary>
    /// <param name="Context"></param>
    /// <returns></returns>
    static public string GetProductFeedbackURL(ref REXContext Context)
    {
      return GetProductData(ref Context, REXConst.REX_ProductDataFeedbackURL);
    }

    /// <summary>
    /// Set product feedback URL
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="URL"></param>
    static public void SetProductFeedbackURL(ref REXContext Context, string URL)
    {
      SetProductData(ref Context, REXConst.REX_ProductDataFeedbackURL, URL);
    }
        

    /// <summary>
    /// Return Produt Data depends on Product.Type, Product Sub Type
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="DataName"></param>
    /// <returns></returns>
    static public string GetProductData(ref REXContext Context, string DataName)
    {
      // ProductName is never empty because GetProductName falls back to the type name, so the "."
      // + ProductName keys are always built.
      string ProductName = GetProductName(ref Context);
      string ProductSubName = GetProductSubName(ref Context);
      string result = "";
      List<string> Keys = new List<string>();
      // The default sub name is used only for lookup and is never written back to the context.
      if (ProductSubName == "")
      {
        if (Context.Product.Data.ContainsKey(REXConst.REX_ProductDataSubNameDefault))
        {
          ProductSubName = Context.Product.Data[REXConst.REX_ProductDataSubNameDefault];
        }
      }
      if (ProductSubName != "")
      {
        // Candidate keys are tried from most to least specific. For DataName "REX_URL", name
        // "Revit" and sub name "Structure" the order is REX_URL.Structure,
        // REX_URL.Revit.Structure, REX_URL.Revit, REX_URL.
        Keys.Add(DataName + "." + ProductSubName);
        if (ProductName != "")
        {
          Keys.Add(DataName + "." + ProductName + "." + ProductSubName);
        }
      }
      if (ProductName != "")
      {
        Keys.Add(DataName + "." + ProductName);
      }
      Keys.Add(DataName);

      foreach (string key in Keys)
      {
        if (Context.Product.Data.ContainsKey(key))
        {
          result = Context.Product.Data[key];
        }
        // Because an empty stored value does not stop the search, a blank specific entry falls
        // through to the more general keys.
        if (!String.IsNullOrEmpty(result))
        {
          break;
        }
      }

      // Returns an empty string when no candidate key holds a non-empty value.
      return result;
    }

    /// <summary>
    /// Writes only the fully qualified key, such as "REX_URL.Revit.Structure". GetProductData tries
    /// "REX_URL.Structure" before that key, so an existing entry there takes precedence over what
    /// is written here.
    /// </summary>
    static public void SetProductData(ref REXContext Context, string DataName, string DataValue)
    {
      string ProductName = GetProductName(ref Context);
      string ProductSubName = GetProductSubName(ref Context);

      // Name is appended before sub name, matching the name-then-subname key that GetProductData
      // checks.
      if (ProductName != "")
      {
        DataName = DataName + "." + ProductName;
      }
      // The default sub name is not applied here, so a value set without an explicit sub name
      // lands on "DataName.Name" only.
      if (ProductSubName != "")
      {
        DataName = DataName + "." + ProductSubName;
      }

      if (Context.Product.Data.ContainsKey(DataName))
      {
        Context.Product.Data[DataName] = DataValue;
      }
      else
      {
        Context.Product.Data.Add(DataName, DataValue);
      }

    }


    /// <summary>
    /// Return Product Bitmap Path referrend to context ProductType and ProductSubType
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="Env"></param>
    /// <returns></returns>
    static public string GetProductBitmapFullPath(REXContext Context, REXEnvironment Env, REXInterfaceType IntType, bool Small)
    {
      REXContext NewContext;
      // A temporary context is loaded only for a specific different type; REX_ProdAny and
      // REX_ProdMain reuse the caller's context unchanged.
      if (((Context.Product.Type != IntType)) && (IntType != REXInterfaceType.REX_ProdAny) && (IntType != REXInterfaceType.REX_ProdMain))
      {
        NewContext = new REXContext();
        NewContext.Product.Type = IntType;
        // Env.LoadProduct fills the temporary context, so the caller's context is never modified
        // by this lookup.
        Env.LoadProduct(ref NewContext);
      }
      else
      {
        NewContext = Context;
      }
      string Bitmap = REXController.GetProductData(ref NewContext, Small ? REXConst.REX_ProductDataBitmap_16 : REXConst.REX_ProductDataBitmap_32);
      if (!String.IsNullOrEmpty(Bitmap))
      {
        // The bitmap file name is resolved against the common data folder of the product type
        // actually used for the lookup, which may differ from the caller's type.
        string fname = Path.Combine(Env.GetPath(REXEnvironment.PathType.REX_PathDataCommon, NewContext.Product.Type.ToString()), Bitmap);
        if (File.Exists(fname))
        {
          return fname;
        }
      }
      // Returns null, not an empty string, when no bitmap key is set or the file is missing on
      // disk.
      return null;
    }

    /// <summary>
    /// Return Product Bitmap Path referrend to product type found in current context
    /// </summary>
    /// <param name="Context"></param>
    /// <param name="Env"></param>
    /// <param name="Small"></param>
    /// <returns></returns>
    static public string GetProductBitmapFullPath(REXContext Context, REXEnvironment Env, bool Small)
    {
      return GetProductBitmapFullPath(Context, Env, Context.Product.Type, Small);
    }


    static public object QueryAPIObject(IREXApplication2 App)
    {
      try
      {
        if (App == null)
        {
          return null;
        }
        // Asks the application for its API interface object; a null reply falls through to the
        // shared null return.
        REXCommand Command = new REXCommand(REXCommandType.REX_CommandQuery, REXConst.RunContext.QueryAPIInterface);
        object reference = App.Command(ref Command);
        if (reference != null)
        {
          return reference;
        }
      }
      catch
      {
      }
      return null;
    }

    static public object CommandRun(IREXApplication2 App)
    {
      try
      {
        if (App == null)
        {
          return null;
        }
        REXCommand Command = new REXCommand(REXCommandType.REX_CommandRun);
        // Returns whatever the run command produces, which may itself be null; exceptions also
        // give null.
        return App.Command(ref Command);
      }
      catch
      {
      }
      return null;
    }

    /// <summary>
    /// Return Local Common Interface base on context version informations
    /// </summary>
    /// <param name="context"></param>
    /// <returns></returns>
    static public Autodesk.REX.Common.IREXLocalCommon GetREXLocalCommon(ref REXContext context)
    {
      // Only the first call's context version name decides which foundation assembly is loaded; a
      // failed load leaves the cache null, so the next call tries again.
      if (localCommon == null)
      {
        try
        {
          string ModulesVersionName = GetProductVersionName(ref context);
          // Resolution is delegated to REXAssemblies.Resolve with the context's version name,
          // rather than to the runtime's default probing.
          Assembly REXFoundationModule = REXAssemblies.Resolve(null, new ResolveEventArgs(@"REX.Foundation, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null"), 
            ModulesVersionName, Assembly.GetExecutingAssembly());
          // The as-cast is absent, so a created instance that does not implement IREXLocalCommon
          // throws and is swallowed, leaving null.
          localCommon = ((Autodesk.REX.Common.IREXLocalCommon)(REXFoundationModule.CreateInstance("REX.Common.REXLocalCommon")));
        }
        catch
        {
        }
      }
      return localCommon;
    }
       
  } // REXController

}

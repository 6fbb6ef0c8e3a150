/*
 * Reads per-extension settings from settings.xml files, writes and reads the binary header and
 * payload of extension data, and provides small WinForms base classes that reach the extension
 * through a shared REXExtension reference. REXExtensionBaseSettings loads the user, system and
 * config folders in that order. It walks the ROXML, settings and control elements and collects
 * context entries, which it filters by architecture and OS version. REXExtensionData writes a
 * header flagged by a marker bit, then the subclass's own fields, then a length-prefixed formatter
 * block, and Load must read them back in that same order. REXExtensionContext holds run-time
 * control options, and REXExtensionMainControl switches layouts on toolbox selection and refreshes
 * the form hook.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Xsl;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using System.Resources;
using System.Diagnostics;
using System.Collections.Generic;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Logging;
using PlatformUtilities;

namespace REX.Common
{
  /// <summary>
  /// Settings for one extension, filled from XML. Languages and UserInterface are only changed when
  /// their elements are present, and Valid records that the element was read.
  /// </summary>
  public class REXExtensionBaseSettings {
    private REXEnvironment environment;
    private REXContext context;

    public REXExtensionSettingsLanguages Languages = new REXExtensionSettingsLanguages();

    public REXExtensionSettingsUserInterface UserInterface = new REXExtensionSettingsUserInterface();

    /// <summary>
    /// Filled in file order across every loaded folder and never cleared here, so repeated loads
    /// append duplicates and FindContext returns the earliest entry.
    /// </summary>
    private List<REXExtensionSettingsContext> contexts = new List<REXExtensionSettingsContext>();

    /// <summary>
    /// Ctx.Product must be set at construction, and Ctx.Extension is read later by the
    /// parameterless LoadSettings.
    /// </summary>
    public REXExtensionBaseSettings(REXContext Ctx) {
      this.context = Ctx;
      this.environment = new REXEnvironment(Ctx.Product.VersionName);
    }

    /// <summary>
    /// Uses the extension's own name as the module folder name for all three locations.
    /// </summary>
    public virtual bool LoadSettings() {
      return this.LoadContextSettings(this.context.Extension.Name);
    }

    public virtual bool LoadContextSettings(string CtxName) {
      // Loads user, then system, then config, and && stops at the first failing folder. Because
      // contexts are appended, entries from the user folder come first and win in FindContext.
      return this.LoadSettings(this.environment.GetModulePath(REXEnvironment.PathType.PathTypeUser, CtxName)) && this.LoadSettings(this.environment.GetModulePath(REXEnvironment.PathType.PathTypeSystem, CtxName)) && this.LoadSettings(this.environment.GetModulePath(REXEnvironment.PathType.PathTypeConfig, CtxName));
    }

    /// <summary>
    /// Returns false for an empty folder or any exception, but true when the folder has no
    /// settings.xml, so a missing file does not break the chain in LoadContextSettings.
    /// </summary>
    public bool LoadSettings(string Folder) {
      try {
        string path = Folder;
        if (path == "") {
          Logger.Error("Bad environment!\n" + Environment.StackTrace.ToString());
          return false;
        }
        string fileName = path + "\\settings.xml";
        if (!File.Exists(fileName))
          return true;
        return this.LoadSettingsXML(fileName);
      } catch (Exception ex) {
        Logger.LogException("Load settings xml data exception!", ex);
        return false;
      }
    }

    /// <summary>
    /// Case-insensitive lookup through ToLower on both sides that returns the first match in load
    /// order, or null. Name must not be null.
    /// </summary>
    public REXExtensionSettingsContext FindContext(string Name) {
      foreach (REXExtensionSettingsContext item in this.contexts) {
        if (item.Name.ToLower() == Name.ToLower())
          return item;
      }
      return null;
    }

    /// <summary>
    /// Same first-match rule, with SubName also compared case-insensitively.
    /// </summary>
    public REXExtensionSettingsContext FindContext(string Name, string SubName) {
      foreach (REXExtensionSettingsContext item in this.contexts) {
        if (item.Name.ToLower() == Name.ToLower() && item.SubName.ToLower() == SubName.ToLower())
          return item;
      }
      return null;
    }

    public REXEnvironment GetREXEnvironment {
      get {
        return this.environment;
      }
    }

    /// <summary>
    /// Receives every element that the parser does not recognise at any of the three levels.
    /// Returning false marks the whole load as failed, but sibling elements are still parsed.
    /// </summary>
    public virtual bool OnParse(XmlNode Node) {
      return true;
    }

    /// <summary>
    /// Walks only the document's top-level nodes. A false from ParseRoot returns immediately, while
    /// anything else, including the XML declaration node, is passed to OnParse.
    /// </summary>
    protected bool LoadSettingsXML(string FullPath) {
      bool result = true;
      try {
        XmlDocument document = new XmlDocument();
        document.Load(FullPath);
        if (document.HasChildNodes) {
          for (int index = 0; index < document.ChildNodes.Count; index++) {
            if (document.ChildNodes[index].Name == "ROXML") {
              if (this.ParseRoot(document.ChildNodes[index]))
                continue;
              return false;
            }
            result &= this.OnParse(document.ChildNodes[index]);
          }
        }
        return result;
      } catch (XmlException ex) {
        Logger.SetSource("Engine");
        Logger.LogException("Parse settings xml data exception!", ex);
        return false;
      }
    }

    /// <summary>
    /// Second level: settings children go to ParseSettings, which aborts the load on false, while
    /// other children go to OnParse and only lower the result.
    /// </summary>
    private bool ParseRoot(XmlNode node) {
      bool result = true;
      if (node.HasChildNodes) {
        for (int index = 0; index < node.ChildNodes.Count; index++) {
          if (node.ChildNodes[index].Name == "settings") {
            if (!this.ParseSettings(node.ChildNodes[index]))
              return false;
          } else
            result &= this.OnParse(node.ChildNodes[index]);
        }
      }
      return result;
    }

    /// <summary>
    /// Third level: control children are read by ParseControl, and other children go to OnParse.
    /// </summary>
    private bool ParseSettings(XmlNode node) {
      bool result = true;
      if (node.HasChildNodes) {
        for (int index = 0; index < node.ChildNodes.Count; index++) {
          if (node.ChildNodes[index].Name == "control") {
            if (!this.ParseControl(node.ChildNodes[index]))
              return false;
          } else
            result &= this.OnParse(node.ChildNodes[index]);
        }
      }
      return result;
    }

    /// <summary>
    /// Returns false when the current OS matches any entry, meaning the context is to be disabled.
    /// Entries are separated by ';' and each has the form "comparison version [architecture]".
    /// Example: "&gt;= 6.0" matches a 6.2 system because Version compares component by component. A
    /// third token restricts the match to an equal PlatformHelper platform name. Null or empty
    /// input returns true.
    /// </summary>
    public bool CheckOperatingSystem(string osDisable) {
      if (!string.IsNullOrEmpty(osDisable)) {
        foreach (string entry in osDisable.Split(';')) {
          if (string.IsNullOrEmpty(entry))
            continue;
          string[] parts = entry.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
          string architecture = "";
          string comparison = "=";
          if (parts.Length > 0)
            comparison = parts[0];
          if (parts.Length <= 1)
            break;
          // A malformed version throws here, and nothing up to LoadSettings(string) catches it, so
          // that load logs the error and fails.
          Version version = new Version(parts[1]);
          if (parts.Length > 2)
            architecture = parts[2];
          bool matches = false;
          // Only these five tokens are tested, so any other comparison token never matches.
          if (comparison == "=" && Environment.OSVersion.Version == version)
            matches = true;
          if (comparison == "<" && Environment.OSVersion.Version < version)
            matches = true;
          if (comparison == ">" && Environment.OSVersion.Version > version)
            matches = true;
          if (comparison == "<=" && Environment.OSVersion.Version <= version)
            matches = true;
          if (comparison == ">=" && Environment.OSVersion.Version >= version)
            matches = true;
          if (matches) {
            // An empty architecture means the entry applies to every platform.
            if (string.IsNullOrEmpty(architecture) || PlatformHelper.GetPlatformName() == architecture)
              return false;
          }
        }
      }
      return true;
    }

    /// <summary>
    /// Reads the control element's children and returns true on every path, so bad attributes can
    /// only fail the load through exceptions.
    /// </summary>
    private bool ParseControl(XmlNode node) {
      if (node.HasChildNodes) {
        for (int index = 0; index < node.ChildNodes.Count; index++) {
          if (node.ChildNodes[index].Name == "languages") {
            this.Languages.Supported = REXXMLHelper.GetAttributeAsBool(node.ChildNodes[index], "supported");
            this.Languages.Valid = true;
          }
          if (node.ChildNodes[index].Name == "userinterface") {
            this.UserInterface.Supported = REXXMLHelper.GetAttributeAsBool(node.ChildNodes[index], "supported");
            this.UserInterface.Valid = true;
          }
          if (node.ChildNodes[index].Name == "context") {
            REXExtensionSettingsContext settingsContext = new REXExtensionSettingsContext();
            settingsContext.Name = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "name");
            settingsContext.SubName = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "subname");
            settingsContext.MinVersion = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "version");
            settingsContext.Options = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "optionlist");
            settingsContext.Supported = REXXMLHelper.GetAttributeAsBool(node.ChildNodes[index], "supported");
            settingsContext.Languages = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "languages");
            settingsContext.Architecture = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "architecture");
            settingsContext.OperatingSystem = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "os.disable");
            // An absent parameters attribute defaults to true. ReadStatus.Parameters is set only
            // when the attribute is in the file, so an explicit value can be told apart from the
            // default.
            if (!REXXMLHelper.IsAttribute(node.ChildNodes[index], "parameters")) {
              settingsContext.Parameters = true;
            } else {
              settingsContext.ReadStatus.Parameters = true;
              settingsContext.Parameters = REXXMLHelper.GetAttributeAsBool(node.ChildNodes[index], "parameters");
            }
            // Order matters: an architecture mismatch disables the context first, and the OS check
            // below runs only on contexts still supported, so it can disable a context but never
            // re-enable one.
            if (settingsContext.Architecture != "" && PlatformHelper.GetPlatformName() != settingsContext.Architecture) {
              settingsContext.Supported = false;
            }
            if (settingsContext.Supported) {
              settingsContext.Supported = this.CheckOperatingSystem(settingsContext.OperatingSystem);
            }
            // Any form value other than "non-modal" or "control" gives modal mode. Without the
            // attribute, ControlMode keeps its default and ReadStatus.ControlMode stays unset.
            if (REXXMLHelper.IsAttribute(node.ChildNodes[index], "form")) {
              settingsContext.ReadStatus.ControlMode = true;
              string form = REXXMLHelper.GetAttributeAsString(node.ChildNodes[index], "form");
              settingsContext.ControlMode = REXControlMode.REXControlModal;
              if (form == "non-modal") {
                settingsContext.ControlMode = REXControlMode.REXControlNotModal;
              }
              if (form == "control") {
                settingsContext.ControlMode = REXControlMode.REXControlControl;
              }
            }
            // Unsupported contexts are still stored, so FindContext can return them and callers
            // must check Supported.
            this.contexts.Add(settingsContext);
          }
        }
      }
      return true;
    }
  }

  /// <summary>
  /// Run-time options for one extension invocation, grouped in the Control struct, with defaults
  /// set by the constructor.
  /// </summary>
  public class REXExtensionContext {
    /// <summary>
    /// SaveHeader writes this value as an int and LoadHeader casts it back, so inserting members
    /// anywhere but the end shifts later values and misreads stored data.
    /// </summary>
    public enum REXStandardRunContext : int
    {
      None,
      Other,
      RCad,
      Robot,
      Revit,
      ESOP,
      CBS,
      OperationClear,
      OperationEditTemplate,
      ContextApiCommand,
      SoftReset,
      DataLoadFromCoordinator,
      DataSaveToCoordinator,
      USER_CONTENT,
    }

    public enum REXStandardOwner : int
    {
      Parent,
      Revit,
      SOLRADEX = 3,
      RSA,
      /// <summary>
      /// Explicit values leave gaps: Parent 0, Revit 1, SOLRADEX 3, RSA 4, Other 6.
      /// </summary>
      Other  = 6,
    }

    public enum REXLevelType : int
    {
      Standard,
      RSA,
    }

    /// <summary>
    /// Records which REXControl members were explicitly assigned. UserInterface is its only member.
    /// </summary>
    public struct REXControlFlags {
      public bool UserInterface;
    }

    public struct REXControl {
      public bool ShowErrorsDialog;

      private bool userInterface;
      /// <summary>
      /// The setter also sets Flags.UserInterface, marking the value as assigned rather than
      /// defaulted.
      /// </summary>
      public bool UserInterface {
        get {
          return this.userInterface;
        }
        set {
          this.userInterface = value;
          this.Flags.UserInterface = true;
        }
      }

      public string RunContext;

      public REXStandardRunContext StandardRunContext;
      
      public bool VerifySelection;

      public bool APIContext;

      public bool NoUI;

      public bool LanguagesSupport;

      public bool ForceHideManager;

      public bool InteractiveCommand;

      public bool RegionalSettingsSupport;
      
      public REXLevelType LevelType;

      public REXStandardOwner StandardOwner   ;
      
      public string Owner;

      public REXControlFlags Flags;
    };

    /// <summary>
    /// A field, not a property: assignments such as this.Control.NoUI = … modify the stored struct
    /// in place and would not compile against a property that returns the struct.
    /// </summary>
    public REXControl Control;

    public REXExtensionContext() {
      this.Control.Flags = new REXControlFlags();
      this.Control.ShowErrorsDialog = true;
      // Goes through the setter, which turns Flags.UserInterface on.
      this.Control.UserInterface = true;
      this.Control.RunContext = "";
      this.Control.VerifySelection = false;
      this.Control.NoUI = false;
      this.Control.LanguagesSupport = true;
      this.Control.StandardRunContext = REXStandardRunContext.None;
      this.Control.ForceHideManager = false;
      this.Control.InteractiveCommand = false;
      // Must stay after the UserInterface assignment above, so that the default value does not
      // count as an explicit one.
      this.Control.Flags.UserInterface = false; 
      this.Control.RegionalSettingsSupport = false;
      this.Control.StandardOwner = REXStandardOwner.Parent;
      this.Control.Owner = "";
      this.Control.LevelType = REXLevelType.Standard; 
    }
  }

  /// <summary>
  /// UserControl base for extension panels. The extension comes from the constructor or
  /// ThisExtension, and the derived properties return null or None when it is unset.
  /// </summary>
  public class REXExtensionControl : UserControl, IREXThisExtension {
    private REXExtension extension;

    public REXExtensionControl()
    {
    }

    public REXExtensionControl(REXExtension Ext) {
      this.extension = Ext;
    }

    [Browsable(false)]
    public REXExtension ThisExtension {
      get {
        return this.extension;
      }
      set {
        this.extension = value;
      }
    }

    [Browsable(false)]
    public REXApplication ThisApplication {
      get {
        if (this.extension != null)
          return this.extension.ThisApplication;
        return null;
      }
    }

    [Browsable(false)]
    public REXContext ThisContext {
      get {
        if (this.extension != null)
          return this.extension.ThisApplication.Context2;
        return null;
      }
    }

    /// <summary>
    /// Falls back to ProductNone when no context is available.
    /// </summary>
    public REXInterfaceType ThisProduct {
      get {
        if (this.ThisContext != null)
          return this.ThisContext.Product.Type;
        return REXInterfaceType.ProductNone;
      }
    }

    public REXExtensionContext.REXStandardRunContext ThisRunContext {
      get {
        if (this.ThisExtension != null)
          return this.ThisExtension.ExtensionContext.Control.StandardRunContext;
        return REXExtensionContext.REXStandardRunContext.None;
      }
    }
    
    /// <summary>
    /// Empty default. LItem is passed by reference, so overrides may replace the layout item.
    /// </summary>
    public virtual void OnActivateLayout(ref REXLayoutItem LItem, bool Activate) {
    }
  }

  /// <summary>
  /// Base for extension data with versioned binary persistence. Save writes the header, the
  /// subclass's BinaryWriter fields and then a length-prefixed BinaryFormatter block, and Load
  /// reads them in the same order through the OnSave/OnLoad overrides.
  /// </summary>
  public class REXExtensionData : REXExtensionObject {
    public enum DataType : int
    {
      Data,
      Results,
    }

    protected REXInterfaceType LoadedProductType;
    
    protected string LoadedRunContext;

    protected REXExtensionContext.REXStandardRunContext LoadedStandardRunContext;

    /// <summary>
    /// VersionCurrent is the subclass's data version written on save. VersionLoaded is the version
    /// read from the stream, with the marker bit removed.
    /// </summary>
    protected long VersionCurrent, VersionLoaded;

    protected DateTime DateTimeLoaded = DateTime.Now;

    protected DateTime DateTimeCreation = DateTime.Now;

    /// <summary>
    /// OR'd into the saved data version as a marker for the extended header, and tested and
    /// stripped by LoadHeader, so data versions must not use that bit themselves.
    /// </summary>
    private long versionFlag = 2147483648L;

    protected OperationStatus LastOperationStatus;

    protected DataMode ModeVal;

    protected DataType DataTypeVal;

    /// <summary>
    /// headerVersion is the layout this code writes (6). loadedHeaderVersion is what the stream
    /// held and decides which fields Load reads.
    /// </summary>
    private long headerVersion;

    private long loadedHeaderVersion;

    /// <summary>
    /// Set once data has been saved, or loaded from a header carrying the flag, and SaveHeader then
    /// keeps the first creation time.
    /// </summary>
    protected bool DataSerialized;

    private Autodesk.REX.Common.IREXRegionalSettings loadedRegionalSettings;

    /// <summary>
    /// Raw regional-settings text from the header, turned into an object on demand by
    /// LoadedRegionalSettings.
    /// </summary>
    private string regionalSettingsData;

    public enum OperationStatus : int {
      OperationStatusOK,
      /// <summary>
      /// Alias with the same value as OperationStatusOK.
      /// </summary>
      OperationStatusOk = OperationStatusOK,
      OperationStatusError,
      OperationStatusErrorData,
      OperationStatusBadExtension,
      OperationStatusNewExtension,
      OperationStatusDiffrentGeometry,
      OperationStatusDiffrentParams,
    }

    public REXExtensionData(REXExtension Ext) : base(Ext) {  
      this.LastOperationStatus = OperationStatus.OperationStatusOK;
      this.ModeVal = DataMode.ModeNone;
      this.headerVersion = 6;
      this.loadedHeaderVersion = 0;
    }

    /// <summary>
    /// Passes the engine's current units system to OnSetDefaults, so overrides can choose defaults
    /// per unit system.
    /// </summary>
    public void SetDefaults()
    {
      this.OnSetDefaults(this.ThisContext.Engine.Units.UnitsSystem);
    }

    public enum DataMode : int
    {
      ModeNone,
      ModeFile,
      ModeObject,
      ModeProject,
      ModeJournaling,
      Local,   // 003: a copy of the data within the program (connection block only)
      Preview, // 002: a preview of the connection (connection block only)
    }

    public bool LoadHeader(ref System.IO.BinaryReader Data, DataMode DataModeSet) {
      return this.LoadHeader(ref Data, DataModeSet, false);
    }

    /// <summary>
    /// Mode holds DataModeSet while reading. When CheckExtensionsModuleData is true, a header from
    /// version 5 on answers with the flag SaveHeader stored, which was true when the saving
    /// context's extension name equalled the serialization name.
    /// </summary>
    public bool LoadHeader(ref System.IO.BinaryReader Data, DataMode DataModeSet, bool CheckExtensionsModuleData) {
      this.Mode = DataModeSet;
      this.LastOperationStatus = OperationStatus.OperationStatusOK;
      if (Data == null) {
        this.Mode = DataMode.ModeNone;
        return false;
      }

      try {
        // True when the running context belongs to the extension whose serialization name this
        // data uses; SaveHeader stores the same test.
        bool onSave = this.ThisContext.Extension.Name == this.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization);
        
        // Read as an int32 into a long, so a marked version is negative until the marker is masked
        // off.
        this.VersionLoaded = Data.ReadInt32();

        // Example: VersionCurrent 3 is saved as 3 with the marker bit set, this test sees the bit,
        // and masking restores 3. Data without the marker holds only this int as its header.
        if (((int)this.VersionLoaded & (int)this.versionFlag) != 0) {

          long num;
          string extensionName = "";
          this.VersionLoaded = (int)this.VersionLoaded & ~(int)this.versionFlag;
          
          this.loadedHeaderVersion = Data.ReadInt32();
          
          // Headers up to 4 have no DataType branch: a date, creation fields from version 3,
          // product and run contexts from version 4, then the extension name.
          if (this.loadedHeaderVersion <= 4) {
            num = Data.ReadInt64();
            this.DateTimeLoaded = DateTime.FromBinary(num).ToLocalTime();

            if (this.loadedHeaderVersion > 2) {
              this.DataSerialized = Data.ReadBoolean();

              num = Data.ReadInt64();
              this.DateTimeCreation = DateTime.FromBinary(num).ToLocalTime();
            }

            if (this.loadedHeaderVersion > 3) {
              this.LoadedProductType = (REXInterfaceType)Data.ReadInt32();

              this.LoadedStandardRunContext = (REXExtensionContext.REXStandardRunContext)Data.ReadInt32();

              this.LoadedRunContext = Data.ReadString();
            }

            extensionName = Data.ReadString();

            // A name mismatch means the data belongs to another extension, so the status becomes
            // BadExtension and nothing more is read.
            if (this.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization) != extensionName) {
              this.LastOperationStatus = OperationStatus.OperationStatusBadExtension;
              this.Mode = DataMode.ModeNone;
              return false;
            }
          } else {
            // Headers 5 and later carry these fields only for DataType.Data, mirroring SaveHeader.
            // Results data stops after the two ints.
            if (this.DataTypeVal == DataType.Data) {
              num = Data.ReadInt64();
              this.DateTimeLoaded = DateTime.FromBinary(num).ToLocalTime();

              this.DataSerialized = Data.ReadBoolean();

              num = Data.ReadInt64();
              this.DateTimeCreation = DateTime.FromBinary(num).ToLocalTime();

              this.LoadedProductType = (REXInterfaceType)Data.ReadInt32();

              this.LoadedStandardRunContext = (REXExtensionContext.REXStandardRunContext)Data.ReadInt32();

              this.LoadedRunContext = Data.ReadString();

              // Regional settings are kept as text here and parsed later on demand.
              bool hasRegionalSettings = Data.ReadBoolean();
              if (hasRegionalSettings) {
                this.regionalSettingsData = Data.ReadString();
              }

              extensionName = Data.ReadString();

              if (this.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization) != extensionName) {
                this.LastOperationStatus = OperationStatus.OperationStatusBadExtension;
                this.Mode = DataMode.ModeNone;
                return false;
              }
              // The module flag exists from header 6 on. Header 5 answers true when the module
              // check is requested.
              if (this.loadedHeaderVersion > 5) {
                bool isModule = Data.ReadBoolean();

                if (CheckExtensionsModuleData)
                  return isModule;
              } else {
                if (CheckExtensionsModuleData)
                  return true;
              }
            }
          }

          // A header newer than this code's layout, above 6, is refused with NewExtension.
          if (this.loadedHeaderVersion > this.headerVersion) {
            this.LastOperationStatus = OperationStatus.OperationStatusNewExtension;
            this.Mode = DataMode.ModeNone;
            return false;
          }
        } else if (CheckExtensionsModuleData && !onSave) {
          return false;
        }

        // Enforced only in the extension's own context: data with a higher version than
        // VersionCurrent is refused, for example loaded 5 against current 4.
        if (onSave && this.VersionLoaded > this.Version) {
          this.LastOperationStatus = OperationStatus.OperationStatusNewExtension;
          this.Mode = DataMode.ModeNone;
          return false;
        }
        this.Mode = DataMode.ModeNone;
        return true;
      } catch (Exception ex) {
        Logger.SetSource("");
        Logger.Log(Logger.LogSeverity.Error, "Load exception!: ", ex);
        this.LastOperationStatus = OperationStatus.OperationStatusError;
        this.Mode = DataMode.ModeNone;
        return false;
      }
    }
    
    /// <summary>
    /// Writes the header-6 layout that LoadHeader reads. For DataType.Data this is the save time, a
    /// true flag, creation time, product, run contexts, regional settings, extension name and the
    /// own-context flag. Times are stored as UTC binary and converted back to local time on load.
    /// </summary>
    public bool SaveHeader(ref System.IO.BinaryWriter Data, DataMode DataModeSet) {

      this.Mode = DataModeSet;
      this.LastOperationStatus = OperationStatus.OperationStatusOK;

      if (Data == null) {
        this.Mode = DataMode.ModeNone;
        return false;
      }

      try {

        bool onSave = this.ThisContext.Extension.Name == this.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization);
        Data.Write((int)this.VersionCurrent | (int)this.versionFlag);

        Data.Write((int)this.headerVersion);

        if (this.DataTypeVal == DataType.Data) {
          Data.Write(DateTime.Now.ToUniversalTime().ToBinary());
          Data.Write(true);
          // The creation time is fixed on the first save only, because later saves find
          // DataSerialized already true.
          if (!this.DataSerialized) {
            this.DateTimeCreation = DateTime.Now;
          }

          Data.Write(this.DateTimeCreation.ToUniversalTime().ToBinary());
          this.DataSerialized = true;

          Data.Write((int)this.ThisContext.Product.Type);

          Data.Write((int)this.ThisExtension.ExtensionContext.Control.StandardRunContext);

          Data.Write(this.ThisExtension.ExtensionContext.Control.RunContext);

          // This bool tells LoadHeader whether a settings string follows, so the two must stay
          // paired.
          Data.Write(this.ThisExtension.ExtensionContext.Control.RegionalSettingsSupport);
          if (this.ThisExtension.ExtensionContext.Control.RegionalSettingsSupport) {
            string settings = "";
            ((IREXRegionalSettings)this.ThisExtension.System.RegionalSettings.RegionalSettingsBase).Save(ref settings);
            Data.Write(settings);
          }

          Data.Write(this.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization));
        
          Data.Write(onSave);
        }

        return true;
      } catch (Exception ex) {
        Logger.SetSource("");
        Logger.Log(Logger.LogSeverity.Error, "Save exception!: ", ex);
        this.LastOperationStatus = OperationStatus.OperationStatusError;
        this.Mode = DataMode.ModeNone;
        return false;
      }
    }

    /// <summary>
    /// Writes the header first, then the subclass data. Both OnSave overloads always run, because
    /// &amp;= does not short-circuit, and their results are combined.
    /// </summary>
    public bool Save(ref System.IO.BinaryWriter Data, DataMode DataModeSet) {

      if (this.SaveHeader(ref Data, DataModeSet) == false) {
        return false;
      }

      this.Mode = DataModeSet;
      this.LastOperationStatus = OperationStatus.OperationStatusOK;

      try {
        bool onSave = this.OnSave(ref Data);
        
        IFormatter formatter = new BinaryFormatter();
        
        // The formatter block is buffered first because its length must be written before its
        // bytes.
        System.IO.Stream Stream = new System.IO.MemoryStream();
        onSave &= this.OnSave(ref Stream, ref formatter);

        Data.Write(Stream.Length);
        if (Stream.Length > 0) {
          // GetBuffer can be longer than the data, so only Stream.Length bytes are written.
          Data.Write(((System.IO.MemoryStream)Stream).GetBuffer(), 0, (int)Stream.Length);
        }

        this.Mode = DataMode.ModeNone;
        return onSave;
      } catch (Exception ex) {
        Logger.SetSource("");
        Logger.Log(Logger.LogSeverity.Error, "Save exception!: ", ex);
        this.LastOperationStatus = OperationStatus.OperationStatusError;
        this.Mode = DataMode.ModeNone;
        return false;
      }
    }
    
    /// <summary>
    /// LoadHeader resets Mode to ModeNone on success, so it is set again here for the OnLoad
    /// overrides.
    /// </summary>
    public bool Load(ref System.IO.BinaryReader Data, DataMode DataModeSet) {
      if (this.LoadHeader(ref Data, DataModeSet) == false) {
        return false;
      }

      this.Mode = DataModeSet;
      this.LastOperationStatus = OperationStatus.OperationStatusOK;
      
      try {
        bool onSave = this.OnLoad(ref Data);   

        // Headers below 2 carry no formatter block, so only the BinaryReader part is read.
        if (this.loadedHeaderVersion > 1) {
          long num = Data.ReadInt64();
          // A zero length means the saved stream was empty and no bytes follow.
          if (num > 0) {
            byte[] buffer = Data.ReadBytes((int)num);

            IFormatter formatter = new BinaryFormatter();
            // The binder resolves stored type names during deserialization. Save writes without
            // one.
            formatter.Binder = new REXSerializationBinder();

            System.IO.Stream Stream = new System.IO.MemoryStream(buffer, 0, (int)num);

            onSave &= this.OnLoad(ref Stream, ref formatter);
          }
        }
        this.Mode = DataMode.ModeNone;
        return onSave;
      } catch (Exception ex) {
        Logger.SetSource("");
        Logger.Log(Logger.LogSeverity.Error, "Load exception!: ", ex);
        this.LastOperationStatus = OperationStatus.OperationStatusError;
        this.Mode = DataMode.ModeNone;
        return false;
      }
    }


    protected virtual void OnSetDefaults(REXUnitsSystemType UnitsSystem) {
    }

    /// <summary>
    /// Runs before the formatter overload. The matching OnLoad must read exactly what this writes,
    /// because the formatter block's length follows directly.
    /// </summary>
    protected virtual bool OnSave(ref System.IO.BinaryWriter Data) {
      return true;
    }

    protected virtual bool OnLoad(ref System.IO.BinaryReader Data) {
      return true;
    }

    /// <summary>
    /// Whatever is written to DataStream is length-prefixed by Save, so an override that writes
    /// nothing costs only the eight-byte length.
    /// </summary>
    protected virtual bool OnSave(ref System.IO.Stream DataStream, ref IFormatter DataFormater) {
      return true;
    }

    protected virtual bool OnLoad(ref System.IO.Stream DataStream, ref IFormatter DataFormater) {
      return true;
    }

    public OperationStatus Status {
      get {
        return this.LastOperationStatus;
      }
      set {
        this.LastOperationStatus = value;
      }
    }

    public int CompareData(REXExtensionData Data) {
      return this.CompareData(Data, true);
    }

    /// <summary>
    /// Returns 1 when this data is older than Data, -1 when it is newer and 0 when equal. With
    /// CompareOnlyDateTime false, the loaded versions decide first and dates only break ties;
    /// versions 2 and 3 give 1 whatever the dates.
    /// </summary>
    public int CompareData(REXExtensionData Data, bool CompareOnlyDateTime) {
      if (CompareOnlyDateTime == false) {
        if (this.VersionData < Data.VersionData)
          return 1;
        if (this.VersionData > Data.VersionData)
          return -1;
      }
      if (this.DateTimeData < Data.DateTimeData)
        return 1;
      if (this.DateTimeData > Data.DateTimeData)
        return -1;
      return 0;
    }

    public DataMode Mode {
      get {
        return this.ModeVal;
      }
      set {
        this.ModeVal = value;
      }
    }

    public long Version {
      get {
        return this.VersionCurrent;
      }
    }

    public long VersionData {
      get {
        return this.VersionLoaded;
      }
    }

    /// <summary>
    /// The save time read from the header, not a file time. It stays at construction time until a
    /// marked header is loaded.
    /// </summary>
    public DateTime DateTimeData {
      get {
        return this.DateTimeLoaded;
      }
    }

    public DateTime DateTimeDataCreation {
      get {
        return this.DateTimeCreation;
      }
    }

    /// <summary>
    /// Built once from the stored text through NewInstance of the current regional settings, and
    /// cached. It stays null when no settings were saved.
    /// </summary>
    public IREXRegionalSettings LoadedRegionalSettings {
      get {
        if (this.loadedRegionalSettings == null) {
          if (!string.IsNullOrEmpty(this.regionalSettingsData)) {
            this.loadedRegionalSettings = ((IREXRegionalSettings)this.ThisExtension.System.RegionalSettings.RegionalSettingsBase).NewInstance;
            this.loadedRegionalSettings.Load(ref this.regionalSettingsData);
          }
        }
        return this.loadedRegionalSettings;
      }
    }

    /// <summary>
    /// Like RunContext and StandardRunContext, reports what the loaded header held rather than the
    /// current session. These are set only by headers of version 4 or later.
    /// </summary>
    public REXInterfaceType ProductType {
      get {
        return this.LoadedProductType;
      }
    }

    public string RunContext {
      get {
        return this.LoadedRunContext;
      }
    }

    public REXExtensionContext.REXStandardRunContext StandardRunContext {
      get {
        return this.LoadedStandardRunContext;
      }
    }
  }

  /// <summary>
  /// Form base for extension windows. A non-modal context gets a Win32.FormHook, and the refresh
  /// methods do nothing when there is no hook.
  /// </summary>
  public class REXExtensionForm : Form, IREXThisExtension {
    private REXExtension extension;

    public REXExtensionForm()
    {
    }

    public REXExtensionForm(REXExtension Ext) {
      this.extension = Ext;
      if (this.extension != null) {
        // ThisContext is reached through the extension, so this check needs the extension set. The
        // parameterless constructor never creates a hook.
        if (this.ThisContext.Control.ControlMode == REXControlMode.REXControlNotModal) {
          this.formHook = new Win32.FormHook(this);
        }
      }
    }

    private Win32.FormHook formHook;

    internal void RefreshHook() {
      if (this.formHook != null) {
        this.formHook.Update();
      }
    }

    /// <summary>
    /// Applies the hook to a given control collection. Toolbox_SelectItem passes the selected
    /// layout's dialog and view controls.
    /// </summary>
    internal void RefreshHookControls(Control.ControlCollection controls) {
      if (this.formHook != null) {
        this.formHook.Update(controls);
      }
    }

    [Browsable(false)]
    public REXExtension ThisExtension {
      get {
        return this.extension;
      }
      set {
        this.extension = value;
      }
    }

    [Browsable(false)]
    public REXApplication ThisApplication {
      get {
        if (this.extension != null)
          return this.extension.ThisApplication;
        return null;
      }
    }

    [Browsable(false)]
    public REXContext ThisContext {
      get {
        if (this.extension != null)
          return this.extension.ThisApplication.Context2;
        return null;
      }
    }

    public REXInterfaceType ThisProduct {
      get {
        if (this.ThisContext != null)
          return this.ThisContext.Product.Type;
        return REXInterfaceType.ProductNone;
      }
    }

    public REXExtensionContext.REXStandardRunContext ThisRunContext {
      get {
        if (this.ThisExtension != null)
          return this.ThisExtension.ExtensionContext.Control.StandardRunContext;
        return REXExtensionContext.REXStandardRunContext.None;
      }
    }
  }

  public class REXExtensionMainControl : REXExtensionControl {
    public REXExtensionMainControl()
    {
    }

    public REXExtensionMainControl(REXExtension Ext)
      : base(Ext)
    {
    }

    /// <summary>
    /// Returns null by default, and overrides can supply a container.
    /// </summary>
    public virtual System.ComponentModel.IContainer Components {
      get {
        return null;
      }
    }

    /// <summary>
    /// Switches layouts on toolbox selection. It ignores events while the layout disables them,
    /// lets OnCanActivateLayout refuse the switch, and otherwise deactivates the old item, selects
    /// the new one and activates it.
    /// </summary>
    protected void Toolbox_SelectItem(object sender, Autodesk.REX.Controls.CREXToolbox.ItemSelectionEventArgs e) {
      if (this.ThisExtension.Layout.DisableEvents) {
        return;
      }
      if (!this.ThisExtension.OnCanActivateLayout(this.ThisExtension.Layout.GetLayoutItem(e.Item))) {
        // When the new item is refused, Update is called and the current layout stays active.
        this.ThisExtension.Layout.Update();
        return;
      }

      // Deactivate before Select and activate after, because Layout.Current changes inside Select.
      // Swapping the order would notify the wrong item.
      this.ThisExtension.OnActivateLayout(this.ThisExtension.Layout.Current, false);
      this.ThisExtension.Layout.Select(e.Item);
      this.ThisExtension.OnActivateLayout(this.ThisExtension.Layout.Current, true);
      
      // IsSubclassOf is false for the exact REXExtensionForm type, so only derived form classes
      // get their hook refreshed with the new layout's controls.
      if (this.ThisExtension.GetForm().GetType().IsSubclassOf(typeof(REXExtensionForm))) {
        if (this.ThisExtension.Layout.Current.Dialog != null) {
          this.ThisExtension.GetForm().RefreshHookControls(this.ThisExtension.Layout.Current.Dialog.Controls);
        }

        if (this.ThisExtension.Layout.Current.View != null) {
          this.ThisExtension.GetForm().RefreshHookControls(this.ThisExtension.Layout.Current.View.Controls);
        }
      }
    }
  }
}

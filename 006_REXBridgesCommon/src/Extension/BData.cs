/*
 * Holds an extension's bridge, road, road host id and one extra serializable object, and moves
 * them to and from a stream. On save, OnSave creates a BDataSerializable through
 * NewDataSerializable and passes it to the formatter. The formatter gets a context from
 * NewStreamingContext that carries this object and the extension. On load, the BDataSerializable
 * deserialization constructor writes the decoded values back into this object's properties.
 * Serialize and Deserialize forward to Extension.ExtensionData when it exists; otherwise they save
 * or load through the extension's system, to FilePath or through
 * SaveToFile(true)/LoadFromFile(true) when it is empty.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Utilities;
using REX.Common;
using ISerializable=System.Runtime.Serialization.ISerializable;

namespace REX.Bridges.Common.Extension
{
  /// <summary>
  /// REX extension custom data class.
  /// </summary>
  public class BData : REXData, IBData, IBExtensionObject
  {
    #region Fields

    /// <summary>
    /// Current bridge; it is changed through the Bridge setter so that the changing and changed
    /// events fire.
    /// </summary>
    private BBridge _mBridge;
    /// <summary>
    /// Holds the outgoing bridge only while the Bridge setter raises its events, and is null at all
    /// other times.
    /// </summary>
    private BBridge _mPreviousBridge;
    /// <summary>
    /// Set to the object built by OnSave or the one produced by OnLoad.
    /// </summary>
    private BDataSerializable _dataSerializableRef;
    private RoadDataModel.Road.RoadPart _mRoad;
    private ISerializable _mOther;
    private string _mRoadHostId;

    /// <summary>
    /// Used by DataSerializationType only when SerializationFromMenu is false and there is no
    /// ExtensionData; Serialize and Deserialize overwrite it on their file path.
    /// </summary>
    private BDataSerializationType _mDataSerializationType = BDataSerializationType.Other;
    private bool _mSerializationFromMenu;
    /// <summary>
    /// While this is false, writes to SerializationFromMenu are ignored; Serialize and Deserialize
    /// clear it for the length of their call.
    /// </summary>
    private bool _mAllowSerialziationFromMenuChange = true;

    private string _mFilePath;

    #endregion Fields

    #region Events

    public virtual event EventHandler BridgeChanged;
    public virtual event EventHandler BridgeChanging;

    #endregion Events

    #region Ctors

    /// <summary>
    /// Default constructor.
    /// </summary>
    public BData(BExtension extension)
      : base(extension)
    {
      // For example, a TempPath of C:\T\x.tmp gives a FilePath of C:\T\LastRoad.rxd.
      FilePath = Path.GetDirectoryName(Extension.TempPath) + "\\LastRoad.rxd";
    }

    #endregion Ctors

    #region Serialization methods

    // Must be overriden in order to set actual added REX serialization class

    /// <summary>
    /// Creates new serialization class;
    /// </summary>
    protected virtual BDataSerializable NewDataSerializable()
    {
      // Derived classes override this to supply their own subclass; the object reads this
      // instance's values later, in GetObjectData.
      return new BDataSerializable(this);
    }

    /// <summary>
    /// Always returns true: a deserialization failure is only logged as a debug error, and
    /// DataSerializableRef keeps its previous value.
    /// </summary>
    protected override bool OnLoad(ref Stream dataStream,
                                   ref IFormatter dataFormater)
    {
      // Save formatter context
      StreamingContext context = dataFormater.Context;
      // The BDataSerializable constructor throws unless the context holds this object under
      // "DataRef", so the caller's context is swapped out here and put back afterwards.
      dataFormater.Context = NewStreamingContext();

      // Deserialize the data
      try
      {
        DataSerializableRef =
          (BDataSerializable) dataFormater.Deserialize(dataStream);
      }
      catch (Exception deserializationException)
      {
        string message = "Failed try of deserialization type: " +
                         DataSerializationType;
        deserializationException.GetType();
        string debugMessage = message;
        Extension.Errors.AddDebug(debugMessage);
      }

      // Restore formatter context
      dataFormater.Context = context;

      // For bridge extensions with a loaded bridge, each element message is reported as a warning
      // under that element's name.
      if (Extension.IsBridgeExtension && Bridge != null)
        foreach (BElementMessage currentElementMessage in Bridge.ElementMessages.Messages)
        {
          Extension.Errors.Add(currentElementMessage.Element.Name,
                               currentElementMessage.Message,
                               Autodesk.REX.Common.REXErrorLevel.Warning);
        }

      // Return success.
      return true;
    }

    /// <summary>
    /// A fresh serializable object is created on every save. Returns false only when the formatter
    /// throws.
    /// </summary>
    protected override bool OnSave(ref Stream dataStream,
                                   ref IFormatter dataFormater)
    {
      // Instantiate data serialization object
      DataSerializableRef = NewDataSerializable();
      bool saved = true;

      // Serialize the data
      if (DataSerializableRef != null)
      {
        // Save formatter context
        StreamingContext context = dataFormater.Context;
        // GetObjectData passes this context on to its own nested BinaryFormatter, so nested
        // objects see the same "DataRef" and "Extension" entries.
        dataFormater.Context = NewStreamingContext();

        // Serialize the data
        try
        {
          dataFormater.Serialize(dataStream, DataSerializableRef);
        }
        catch (Exception serializationException)
        {
          saved = false;
          string message = "Failed try of serialization type: " +
                           DataSerializationType;
          serializationException.GetType();
          string debugMessage = message;
          Extension.Errors.AddDebug(debugMessage);
        }

        // Restore formatter context
        dataFormater.Context = context;
      }

      // Return result.
      return saved;
    }

    /// <summary>
    /// Either path returns the result of the save. When there is no ExtensionData, the requested
    /// type is first reduced with BEx.Compact against the File types and stored, so that
    /// DataSerializationType reports it during the save.
    /// </summary>
    public virtual bool Serialize(
      BDataSerializationType dataSerializationType)
    {
      bool result;
      bool oldAllowSerialziationFromMenuChange =
        AllowSerialziationFromMenuChange;
      // Locking keeps SerializationFromMenu unchanged during the nested save; the previous
      // permission is restored on both branches before returning.
      AllowSerialziationFromMenuChange = false;

      if (ExtensionData == null)
      {
        _mDataSerializationType =
          BEx.Compact(dataSerializationType,
                      BDataSerializationTypes.File);
        if (String.IsNullOrEmpty(FilePath))
          result = Extension.System.SaveToFile(true);
        else
          result = Extension.System.SaveToFile(FilePath);

        AllowSerialziationFromMenuChange =
          oldAllowSerialziationFromMenuChange;

        return result;
      }
      else
      {
        result = ExtensionData.Serialize(
          dataSerializationType);

        AllowSerialziationFromMenuChange =
          oldAllowSerialziationFromMenuChange;

        return result;
      }
    }

    /// <summary>
    /// Mirrors Serialize, using LoadFromFile in place of SaveToFile and delegating to
    /// ExtensionData.Deserialize when that exists.
    /// </summary>
    public virtual bool Deserialize(
      BDataSerializationType dataSerializationType)
    {
      bool result;
      bool oldAllowSerialziationFromMenuChange =
        AllowSerialziationFromMenuChange;
      AllowSerialziationFromMenuChange = false;

      if (ExtensionData == null)
      {
        _mDataSerializationType =
          BEx.Compact(dataSerializationType,
                      BDataSerializationTypes.File);
        if (String.IsNullOrEmpty(FilePath))
          result = Extension.System.LoadFromFile(true);
        else
          result = Extension.System.LoadFromFile(FilePath);

        AllowSerialziationFromMenuChange =
          oldAllowSerialziationFromMenuChange;

        return result;
      }
      else
      {
        result = ExtensionData.Deserialize(
          dataSerializationType);

        AllowSerialziationFromMenuChange =
          oldAllowSerialziationFromMenuChange;

        return result;
      }
    }

    /// <summary>
    /// This method and the other Other-related methods below use ExtensionData without a null
    /// check, so an extension data object must be present.
    /// </summary>
    public bool DeserializeOther(object host,
                                 out ISerializable other)
    {
      var result = ExtensionData.
        DeserializeOther(host,
                         out other);

      return result;
    }

    public bool DeserializeOther(object host)
    {
      var result = ExtensionData.
        DeserializeOther(host);

      return result;
    }

    public bool SerializeOther(object host, ISerializable other)
    {
      var result = ExtensionData.
        SerializeOther(host, other);

      return result;
    }

    public bool SerializeOther(object host)
    {
      var result = ExtensionData.
        SerializeOther(host);

      return result;
    }

    /// <summary>
    /// Stores the current context's extension name for the host, wrapped as a
    /// BSerializable&lt;string&gt; and passed through SerializeOther.
    /// </summary>
    public bool SerializeForModify(object host)
    {
      string text = this.Extension.ThisContext.Extension.Name;
      var result = SerializeOther(host,
                                  new BSerializable<string>(
                                    text));

      return result;
    }

    public bool ClearSerialization(object host)
    {
      var result = ExtensionData.
        ClearSerialization(host);

      return result;
    }

    #endregion Serialization methods

    #region OnBridgeChanged & OnBridgeChanging

    /// <summary>
    /// Does nothing when no bridge is set. Otherwise it clears the extension data's bridge first,
    /// then this one, which raises the bridge events, and saves with the RoadAnbrinoZa type.
    /// </summary>
    public virtual void DeleteBridge()
    {
      if (Bridge != null)
      {
        if (ExtensionData != null)
          ExtensionData.DeleteBridge();
        Bridge = null;
        Serialize(BDataSerializationType.RoadAnbrinoZa);
      }

      return;
    }

    /// <summary>
    /// Same as DeleteBridge for the road, but it raises no events and does not save.
    /// </summary>
    public virtual void DeleteRoad()
    {
      if (Road != null)
      {
        if (ExtensionData != null)
          ExtensionData.DeleteRoad();
        Road = null;
      }

      return;
    }

    /// <summary>
    /// Shows the data in the dialogs: those that follow the bridge read it again.
    /// </summary>
    public virtual void SetDialogs()
    {
      if (BridgeChanged != null)
        BridgeChanged(this, EventArgs.Empty);
    }

    /// <summary>
    /// The event fires first. Then, because the setter still holds the old bridge in
    /// PreviousBridge, the old bridge's Revit ids are added to the new bridge as unused. This step
    /// is skipped when either bridge is null.
    /// </summary>
    protected virtual void OnBridgeChanged()
    {
      if (BridgeChanged != null)
        BridgeChanged(this, EventArgs.Empty);

      if (Bridge != null && PreviousBridge != null)
        Bridge.AddUnusedRevitIds(PreviousBridge.RevitIds);
      return;
    }

    protected virtual void OnBridgeChanging()
    {
      if (BridgeChanging != null)
        BridgeChanging(this, EventArgs.Empty);
      return;
    }

    /// <summary>
    /// Raises the changed event without assigning a bridge; PreviousBridge is then null, so no
    /// Revit ids are moved.
    /// </summary>
    internal void RaiseBridgeChanged()
    {
      OnBridgeChanged();
    }

    #endregion OnBridgeChanged & OnBridgeChanging

    /// <summary>
    /// The "DataRef" entry is what BDataSerializable's deserialization constructor looks up; it
    /// throws if the entry is missing or is not a BData.
    /// </summary>
    public virtual StreamingContext NewStreamingContext()
    {
      var dictionary = new Dictionary<string, object>();
      dictionary.Add("DataRef", this);
      dictionary.Add("Extension", Extension);

      var context = new StreamingContext(StreamingContextStates.All, dictionary);

      return context;
    }

    #region Public properties

    public virtual BBridge Bridge
    {
      get
      {
        return
          _mBridge;
      }
      set
      {
        // Assigning the same reference again is a no-op and raises no events.
        if (_mBridge != value)
        {
          // PreviousBridge is set before either event, so handlers of both events and
          // OnBridgeChanged can read the outgoing bridge.
          _mPreviousBridge = _mBridge;

          OnBridgeChanging();
          _mBridge = value;
          OnBridgeChanged();

          // Cleared so that PreviousBridge is non-null only during a change.
          _mPreviousBridge = null;
        }
      }
    }

    public virtual BBridge PreviousBridge
    {
      get
      {
        return
          _mPreviousBridge;
      }
    }

    #endregion Public properties

    #region Protected properties

    /// <summary>
    /// May be null, which sends Serialize and Deserialize to the file-based path.
    /// </summary>
    protected virtual IBData ExtensionData
    {
      get
      {
        return
          Extension.ExtensionData;
      }
    }

    #endregion Protected properties

    #region Private properties

    protected virtual BDataSerializable DataSerializableRef
    {
      get
      {
        return _dataSerializableRef;
      }
      set
      {
        _dataSerializableRef = value;
      }
    }

    #endregion Private properties

    #region Extension

    /// <summary>
    /// Casts the base extension; this assumes the instance was built with a BExtension, as the
    /// constructor's parameter type requires.
    /// </summary>
    public virtual BExtension Extension
    {
      get
      {
        return
          (BExtension) ThisExtension;
      }
    }

    #endregion Extension

    #region Road

    public virtual RoadDataModel.Road.RoadPart Road
    {
      get
      {
        return
          _mRoad;
      }
      set
      {
        _mRoad =
          value;
      }
    }

    #endregion Road

    #region Other

    public virtual ISerializable Other
    {
      get
      {
        return
          _mOther;
      }
      set
      {
        _mOther =
          value;
      }
    }

    #endregion Other

    #region RoadHostId

    /// <summary>
    /// Lazily copied from ExtensionData on the first read while null. Setting it to null makes the
    /// next read fetch it again; an empty string is kept.
    /// </summary>
    public virtual string RoadHostId
    {
      get
      {
        if (_mRoadHostId == null)
          _mRoadHostId = ExtensionData.RoadHostId;
        return _mRoadHostId;
      }
      set
      {
        _mRoadHostId = value;
      }
    }

    #endregion RoadHostId

    #region DataSerializationType

    /// <summary>
    /// Precedence: the menu type (BridgeTemplate) when SerializationFromMenu is true, otherwise the
    /// ExtensionData's type, and only then the stored field.
    /// </summary>
    public virtual BDataSerializationType DataSerializationType
    {
      get
      {
        if (SerializationFromMenu)
          return SerializationTypeForMenu;

        if (ExtensionData != null)
          return ExtensionData.DataSerializationType;

        return _mDataSerializationType;
      }
    }

    #endregion DataSerializationType

    #region FilePath

    public virtual string FilePath
    {
      get
      {
        return _mFilePath;
      }
      set
      {
        _mFilePath = value;
      }
    }

    #endregion FilePath

    /// <summary>
    /// The assignment is silently dropped while AllowSerialziationFromMenuChange is false.
    /// </summary>
    public virtual bool SerializationFromMenu
    {
      get { return _mSerializationFromMenu; }
      set
      {
        if (AllowSerialziationFromMenuChange)
          _mSerializationFromMenu = value;
      }
    }

    public virtual bool AllowSerialziationFromMenuChange
    {
      get { return _mAllowSerialziationFromMenuChange; }
      set { _mAllowSerialziationFromMenuChange = value; }
    }

    /// <summary>
    /// Always BridgeTemplate.
    /// </summary>
    public virtual BDataSerializationType SerializationTypeForMenu
    {
      get
      {
        return BDataSerializationType.BridgeTemplate;
      }
    }
  }
}

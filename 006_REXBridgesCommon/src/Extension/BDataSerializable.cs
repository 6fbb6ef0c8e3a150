/*
 * Serialized form of BData. GetObjectData writes each selected part (road, bridge, road host id,
 * other) as a Base64 string of that part's own BinaryFormatter output. The protected constructor
 * reads those strings back and assigns the decoded parts to the BData found in the streaming
 * context. Which parts are written or read is chosen by DataRef.DataSerializationType, using
 * BEx.Contains, so a save and a load must report the same type to find the same entries. The
 * context must be a dictionary holding the BData under "DataRef", as BData.NewStreamingContext
 * builds it.
 */
using System;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using REX.Bridges.Common.Utilities;
using REX.Common;
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Extension
{
  /// <summary>
  /// REXData serialization class.
  ///
  /// This class is tagged as [Serializable] and implements the GetObjectData method 
  /// in order to serialize the data.
  ///
  /// A specific constructor is provided to perform the deserialization when the model is loaded 
  /// (custom deserialization).
  /// </summary>
  [Serializable]
  public class BDataSerializable :
    REXExtensionDataSerializable,
    IBExtensionChildObject
  {
    #region Fields

    /// <summary>
    /// The owning BData: the source of values when saving, the target when loading, and the route
    /// to Extension.
    /// </summary>
    private BData _mDataRef;

    #endregion Fields

    #region Ctors

    /// <summary>
    /// Default constructor.
    /// </summary>
    public BDataSerializable(BData data)
    {
      _mDataRef = data;
    }

    /// <summary>
    /// Specific deserialization constructor. Necessary:
    ///  - To get the reference on the transient object (REXExtension)
    ///  - To perform any required specific initialization
    /// </summary>
    protected BDataSerializable(SerializationInfo info,
                                StreamingContext context)
    {
      // Each check throws through BException, so the code below runs only with a dictionary
      // context holding a BData under "DataRef".
      if (!context.IsDictionarised())
      {
        BException.ThrowExceptionStreamingContextIsNotDictionarised();
      }

      object dataObj;
      bool contains = context.TryGetValue("DataRef",
                                          out dataObj);
      if (!contains)
      {
        BException.ThrowArgumentExceptionStreamingContextDoesNotContainEntry("DataRef");
      }
      // The "as" cast turns an entry of the wrong type into null, which then gets its own
      // exception naming typeof(BData).
      this._mDataRef = dataObj as BData;
      if (_mDataRef == null)
      {
        BException.ThrowArgumentExceptionStreamingContextDoesNotContainEntry("DataRef",
                                                                             typeof (BData));
      }

      // The nested formatter shares the outer context, so objects decoded inside each part can
      // also reach "DataRef" and "Extension".
      var binFormatter = new BinaryFormatter(null,
                                             context);
      binFormatter.Binder = new REXSerializationBinder();
      // Read only after _mDataRef is set; it decides which named entries are expected in info.
      var type = DataRef.DataSerializationType;

      if (BEx.Contains(type,
                       BDataSerializationTypes.BDataRoad))
      {
        RoadDataModel.Road.RoadPart road = null;
        // A missing entry does not stop loading: it is logged only when the extension is in debug
        // mode, and the part is set to null.
        if (!info.Contains("Road", typeof (string)))
        {
          if (this.Extension.Debug)
            this.Extension.Errors.
              AddErrorSerializationInfoDoesNotContaintEntry(
                "Road");
        }
        else
        {
          // Base64 turns the stored text back into the formatter bytes; for example, a 4-character
          // string decodes to 3 bytes.
          var roadStr = info.GetString("Road");
          using (
            var currentBencodedMStream = new MemoryStream()
            )
          {
            var bytes =
              Convert.FromBase64String(roadStr
                );
            // An empty string decodes to zero bytes and leaves road null.
            if (bytes.Length > 0)
            {
              currentBencodedMStream.Write(bytes,
                                           0,
                                           bytes.
                                             Length);
              currentBencodedMStream.Position = 0L;
              road =
                (RoadDataModel.Road.RoadPart)
                binFormatter.Deserialize(
                                                      currentBencodedMStream);
            }
          }
        }
        // Assigned even when null, so a load replaces any road that was held before.
        DataRef.Road = road;
      }

      if (BEx.Contains(type,
                       BDataSerializationTypes.BDataBridge))
      {
        BBridge bridge = null;
        if (!info.Contains("Bridge", typeof (string)))
        {
          if (this.Extension.Debug)
            this.Extension.Errors.
              AddErrorSerializationInfoDoesNotContaintEntry(
                "Bridge");
        }
        else
        {
          var bridgeStr = info.GetString("Bridge");
          using (
            var currentBencodedMStream = new MemoryStream()
            )
          {
            var bytes =
              Convert.FromBase64String(bridgeStr
                );
            if (bytes.Length > 0)
            {
              currentBencodedMStream.Write(bytes,
                                           0,
                                           bytes.
                                             Length);
              currentBencodedMStream.Position = 0L;
              bridge =
                (BBridge)
                binFormatter.Deserialize(
                                                      currentBencodedMStream);
            }
          }
        }
        // Goes through the Bridge setter, so BridgeChanging and BridgeChanged fire on the BData
        // when the value differs from the current bridge.
        DataRef.Bridge = bridge;
      }

      if (BEx.Contains(type, BDataSerializationTypes.BDataRoadHostId))
      {
        // Unlike the other parts, this one defaults to an empty string when the entry is missing.
        // A decoded value that is not a string still becomes null through the "as" cast.
        var roadHostId = string.Empty;
        if (!info.Contains("RoadHostId", typeof (string)))
        {
          if (this.Extension.Debug)
            this.Extension.Errors.
              AddErrorSerializationInfoDoesNotContaintEntry(
                "RoadHostId");
        }
        else
        {
          var roadHostIdStr = info.GetString("RoadHostId");
          var id = Convert.FromBase64String(roadHostIdStr);
          using (var memory = new MemoryStream())
          {
            memory.Write(id,
                         0,
                         id.Length);
            memory.Position = 0;
            roadHostId = binFormatter.Deserialize(memory) as string;
          }
        }
        // A non-null value, including the empty default, stops the RoadHostId getter from fetching
        // the id from ExtensionData later.
        DataRef.RoadHostId = roadHostId;
      }

      if (BEx.Contains(type, BDataSerializationTypes.BDataOther))
      {
        ISerializable other = null;
        if (!info.Contains("Other", typeof (string)))
        {
          if (this.Extension.Debug)
            this.Extension.Errors.
              AddErrorSerializationInfoDoesNotContaintEntry(
                "Other");
        }
        else
        {
          var otherStr = info.GetString("Other");
          using (
            var currentBencodedMStream = new MemoryStream()
            )
          {
            var bytes =
              Convert.FromBase64String(otherStr
                );
            if (bytes.Length > 0)
            {
              currentBencodedMStream.Write(bytes,
                                           0,
                                           bytes.
                                             Length);
              currentBencodedMStream.Position = 0L;
              other =
                (ISerializable)
                binFormatter.Deserialize(
                                                      currentBencodedMStream);
            }
          }
        }
        // Assigned even when null, in the same way as the road.
        DataRef.Other = other;
      }
    }

    #endregion Ctors

    #region The actual serialization method

    /// <summary>
    /// Overrides to actually serialize the data.
    /// </summary>
    public override void GetObjectData(SerializationInfo info,
                                       StreamingContext context)
    {
      // The base class writes its own entries first; the parts below are added alongside them.
      base.GetObjectData(info, context);

      // Each part is serialized into its own memory stream and stored as a Base64 string, which
      // matches the info.Contains(name, typeof(string)) checks made on load.
      var binFormatter = new BinaryFormatter(null,
                                             context);
      var type = DataRef.DataSerializationType;

      // Serialize
      if (BEx.Contains(type, BDataSerializationTypes.BDataRoad))
      {
        using (var memory = new MemoryStream())
        {
          // A null part writes no entry, so the next load logs it as missing (in debug mode) and
          // sets it to null.
          if (DataRef.Road != null)
          {
            binFormatter.Serialize(memory,
                                   DataRef.Road);
            var arr = memory.ToArray();
            var roadStr = Convert.ToBase64String(arr);
            info.AddValue("Road", roadStr);
          }
        }
      }

      if (BEx.Contains(type, BDataSerializationTypes.BDataBridge))
      {
        using (var memory = new MemoryStream())
        {
          if (DataRef.Bridge != null)
          {
            binFormatter.Serialize(memory,
                                   DataRef.Bridge);
            var arr = memory.ToArray();
            var bridgeStr = Convert.ToBase64String(arr);
            info.AddValue("Bridge", bridgeStr);
          }
        }
      }

      if (BEx.Contains(type, BDataSerializationTypes.BDataRoadHostId))
      {
        using (var memory = new MemoryStream())
        {
          // Reading RoadHostId here may first fetch it from ExtensionData through the getter's
          // lazy load, so the saved id can come from there.
          if (DataRef.RoadHostId != null)
          {
            binFormatter.Serialize(memory,
                                   DataRef.RoadHostId);
            var arr = memory.ToArray();
            var roadHostIdStr = Convert.ToBase64String(arr);
            info.AddValue("RoadHostId",
                          roadHostIdStr);
          }
        }
      }

      if (BEx.Contains(type, BDataSerializationTypes.BDataOther))
      {
        using (var memory = new MemoryStream())
        {
          if (DataRef.Other != null)
          {
            binFormatter.Serialize(memory,
                                   DataRef.Other);
            var arr = memory.ToArray();
            var otherStr = Convert.ToBase64String(arr);
            info.AddValue("Other", otherStr);
          }
        }
      }
    }

    #endregion The actual serialization method

    #region Public properties

    /// <summary>
    /// Set by both constructors, so the members below can rely on it being non-null.
    /// </summary>
    protected virtual BData DataRef
    {
      get
      {
        return
          _mDataRef;
      }
    }

    /// <summary>
    /// Reaches the extension through the owning BData, so it works only after DataRef is set.
    /// </summary>
    public virtual BExtension Extension
    {
      get
      {
        return
          DataRef.Extension;
      }
    }

    public virtual REXApplication ThisApplication
    {
      get
      {
        return
          this.Extension.ThisApplication;
      }
    }

    public virtual Autodesk.REX.Common.REXContext ThisContext
    {
      get
      {
        return
          this.Extension.ThisContext;
      }
    }

    public virtual REXExtension ThisExtension
    {
      get
      {
        return
          this.Extension;
      }
    }

    #endregion Public properties

    #region IBExtensionChildObject Members

    #region Extension parent object

    /// <summary>
    /// Reports the owning BData as this object's extension parent.
    /// </summary>
    IBExtensionObject IBExtensionChildObject.ExtensionParentObject
    {
      get
      {
        return
          DataRef;
      }
    }

    #endregion Extension parent object

    #endregion IBExtensionChildObject Members
  }
}

/*
 * Saves and restores the bridge extension's data to a file and to Revit elements, choosing the
 * targets from the parts contained in a requested serialization type. Serialize, Deserialize and
 * ClearSerialization set the current type for the length of their save, load or remove calls on
 * Extension.Revit.Parameters, and then put the caller's type back. The Other overloads swap Host,
 * and sometimes Extension.Data.Other, in for one call and restore them afterwards. The explicit
 * IBData members check that the host is a non-null Element before they delegate. DeleteBridge and
 * DeleteRoad remove Revit elements from the document.
 */
using System;
using System.Linq;
using System.Runtime.Serialization;
using Autodesk.REX.Controls;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Extension.Revit
{
	public class BDataRevit : BExtensionObject, IBData
	{
		#region Private Member(s)

		/// <summary>
		/// The road family instance. It is set through Road, or by Deserialize from the stored
		/// RoadHostId, and DeleteRoad sets it back to null.
		/// </summary>
		private FamilyInstance roadCore;
		/// <summary>
		/// The element that the BDataOther save and load steps write to and read from; the Other
		/// overloads replace it only for the length of one call.
		/// </summary>
		private Element hostCore;
		private ISerializable otherCore;
		/// <summary>
		/// Starts as Other and is changed only while Serialize, Deserialize or ClearSerialization
		/// runs; each of them restores the value it found.
		/// </summary>
		private BDataSerializationType dataSerializationTypeCore = BDataSerializationType.Other;

		#endregion

		#region Constructor(s)

		public BDataRevit(BExtension extension)
			: base(extension)
		{ }

		static BDataRevit()
		{ }

		#endregion

		#region Method(s)

		/// <summary>
		/// The result starts true and is ANDed with every selected step, so it is true only if all
		/// of them succeed. A failing step does not stop the later ones, which run in the order
		/// File, RoadHost, BElementHosts, BDataOther.
		/// </summary>
		public virtual bool Serialize(BDataSerializationType dataSerializationType)
		{
			bool result = true;
			BDataSerializationType dataSerializationTypeBackup = DataSerializationType;
			DataSerializationTypeCore = dataSerializationType;

			#region BDataSerializationType.File

			if (dataSerializationType.Contains(BDataSerializationTypes.File))
			{
				// With no file path the SaveToFile(true) overload is used; otherwise the data is
				// saved to the stored path.
				if (string.IsNullOrEmpty(Extension.Data.FilePath))
				{
					result &= Extension.System.SaveToFile(true);
				}
				else
				{
					result &= Extension.System.SaveToFile(Extension.Data.FilePath);
				}
			}

			#endregion

			#region BDataSerializationType.RoadHost

			if (dataSerializationType.Contains(BDataSerializationTypes.RoadHost))
			{
				bool success = false;
				bool repeat = true;
				// Makes up to three attempts. The first saves as is; after an OutOfMemoryException
				// the second first calls ClearTopologyInformation(false) and the third calls
				// ClearTopologyInformation(true). Any attempt that does not throw ends the loop,
				// and if all three throw, success stays false.
				for (int i = 0; i < 3; i++)
				{
					if (!repeat)
					{
						break;
					}

					#region Repeat

					if (i == 1)
					{
						Extension.Data.Road.ClearTopologyInformation(false);
					}
					else if (i == 2)
					{
						Extension.Data.Road.ClearTopologyInformation(true);
					}

					try
					{
						success = Extension.Revit.Parameters.SaveToHost(Road);
						repeat = false;
					}
					catch (OutOfMemoryException ex)
					{
						ex.GetType();
						repeat = true;
					}

					#endregion
				}
				result &= success;
			}

			#endregion

			#region BDataSerializationType.BElementHosts

			if (dataSerializationType.Contains(BDataSerializationTypes.BElementHosts))
			{
				// Each family instance among the bridge elements is saved to itself as host.
				foreach (FamilyInstance familyInstance in BEx.GetAll(Extension.Bridge.GetElements()).GetFamilyInstances())
				{
					result &= Extension.Revit.Parameters.SaveToHost(familyInstance);
				}
			}

			#endregion

			#region BDataSerializationType.BDataOther

			if (dataSerializationType.Contains(BDataSerializationTypes.BDataOther))
			{
				result &= Extension.Revit.Parameters.SaveToHost(Host);
			}

			#endregion

			// Restored before the Finish step, so SerializeForModify runs with the caller's type
			// as current.
			DataSerializationTypeCore = dataSerializationTypeBackup;

			#region Finish

			// The modify copy is written only for the exact RoadAnbrinoZa type, not for any type
			// that merely contains its flags, and never while the extension is clearing.
			if (dataSerializationType == BDataSerializationType.RoadAnbrinoZa && !Extension.IsClearing)
			{
				result &= Extension.Data.SerializeForModify(Road);
			}

			#endregion

			return result;
		}

		/// <summary>
		/// The result starts false and is ORed, so it is true when at least one selected step
		/// reports success. BElementHosts runs before RoadHost so that it can set Road before the
		/// RoadHost branch reads it.
		/// </summary>
		public virtual bool Deserialize(BDataSerializationType dataSerializationType)
		{
			bool result = false;
			BDataSerializationType dataSerializationTypeBackup = DataSerializationType;
			DataSerializationTypeCore = dataSerializationType;

			#region BDataSerializationType.File

			if (dataSerializationType.Contains(BDataSerializationTypes.File))
			{
				if (string.IsNullOrEmpty(Extension.Data.FilePath))
				{
					result |= Extension.System.LoadFromFile(true); ;
				}
				else
				{
					result |= Extension.System.LoadFromFile(Extension.Data.FilePath); ;
				}
			}

			#endregion

			#region BDataSerializationType.BElementHosts

			if (dataSerializationType.Contains(BDataSerializationTypes.BElementHosts))
			{
				result |= Extension.Revit.Parameters.LoadFromHost(Host);

				int id;
				// Ids that are not numeric or not above zero are ignored. For example "1234"
				// becomes ElementId(1234); if that element is not a FamilyInstance, Road keeps its
				// old value.
				if (int.TryParse(Extension.Data.RoadHostId, out id) && id > 0)
				{
					ElementId elementId = new ElementId(id);
					Element element = Extension.ExtensionRevit.Document.get_Element(elementId);
					FamilyInstance familyInstance = element as FamilyInstance;
					if (familyInstance != null)
					{
						Road = familyInstance;
					}
				}
			}

			#endregion

			#region BDataSerializationType.RoadHost

			// Skipped when no road is known, whether it was set earlier or found from the stored
			// id above.
			if (dataSerializationType.Contains(BDataSerializationTypes.RoadHost) && Road != null)
			{
				result |= Extension.Revit.Parameters.LoadFromHost(Road);
			}

			#endregion

			#region BDataSerializationType.BDataOther

			if (dataSerializationType.Contains(BDataSerializationTypes.BDataOther) && Host != null)
			{
				result |= Extension.Revit.Parameters.LoadFromHost(Host);
			}

			#endregion

			#region Finish

			DataSerializationTypeCore = dataSerializationTypeBackup;

			#endregion

			return result;
		}

		/// <summary>
		/// Runs Serialize with the Other type against the given host, then restores the previous
		/// Host.
		/// </summary>
		protected virtual bool SerializeOther(Element host)
		{
			bool result = true;
			Element hostBackup = Host;
			Host = host;

			#region Serialization

			result = Serialize(BDataSerializationType.Other);

			#endregion

			Host = hostBackup;

			#region Finish

			return result;

			#endregion
		}

		/// <summary>
		/// Like the single-argument overload, but it also places other into Extension.Data.Other
		/// for the save. Both swapped values are restored in reverse order.
		/// </summary>
		protected virtual bool SerializeOther(Element host, ISerializable other)
		{
			bool result = true;
			ISerializable otherBackup = Extension.Data.Other;
			Extension.Data.Other = other;
			Element hostBackup = Host;
			Host = host;

			#region Serialization

			result = Serialize(BDataSerializationType.Other);

			#endregion

			Host = hostBackup;
			Extension.Data.Other = otherBackup;

			#region Finish

			return result;

			#endregion
		}

		protected virtual bool DeserializeOther(Element host)
		{
			bool result = true;
			Element hostBackup = Host;
			Host = host;

			#region Serialization

			result = Deserialize(BDataSerializationType.Other);

			#endregion

			Host = hostBackup;

			#region Finish

			return result;

			#endregion
		}

		/// <summary>
		/// After the load, the value left in Extension.Data.Other is returned through other, and
		/// the previous value is put back.
		/// </summary>
		protected virtual bool DeserializeOther(Element host, out ISerializable other)
		{
			bool result = true;
			ISerializable otherBackup = Extension.Data.Other;
			Element hostBackup = Host;
			Host = host;

			#region Serialization

			result = Deserialize(BDataSerializationType.Other);

			#endregion

			Host = hostBackup;
			other = Extension.Data.Other;
			Extension.Data.Other = otherBackup;

			#region Finish

			return result;

			#endregion
		}

		/// <summary>
		/// Deletes every non-null bridge family instance in one call. For conceptual mass families
		/// it also deletes the symbol and the family, then removes the data stored on Road.
		/// </summary>
		public virtual void DeleteBridge()
		{
			ElementSet elementSet = new ElementSet();
			foreach (FamilyInstance familyInstance in BEx.GetAll(Extension.Bridge.GetElements())
				.GetFamilyInstances().GetNotNull<FamilyInstance>()
				)
			{
				elementSet.Insert(familyInstance as Element);
				if (familyInstance.Symbol.Family.IsConceptualMassFamily)
				{
					elementSet.Insert(familyInstance.Symbol as Element);
					elementSet.Insert(familyInstance.Symbol.Family as Element);
				}
			}

			Extension.ExtensionRevit.Document.Delete(elementSet);
			ClearSerialization(Road);
		}

		/// <summary>
		/// Deletes the road instance, its symbol and its family in one call, so Road must be set.
		/// It then forgets the road and clears the UI selection when one is available.
		/// </summary>
		public virtual void DeleteRoad()
		{
			ElementSet elementSet = new ElementSet();
			elementSet.Insert(Road as Element);
			elementSet.Insert(Road.Symbol as Element);
			elementSet.Insert(Road.Symbol.Family as Element);
			Extension.ExtensionRevit.Document.Delete(elementSet);
			roadCore = null;
			if (Extension.ExtensionRevit.UIDocument.Selection != null && Extension.ExtensionRevit.UIDocument.Selection.Elements != null)
			{
				Extension.ExtensionRevit.UIDocument.Selection.Elements.Clear();
			}
		}

		/// <summary>
		/// Clears the specified host.
		/// </summary>
		/// <param name="host">The host.</param>
		/// <returns></returns>
		public virtual bool ClearSerialization(Element host)
		{
			// Removes the data twice from the same host, first with the RoadAnbrinoZa type and
			// then with the BridgeElements type; the result is true only if both removals succeed.
			bool result = true;
			BDataSerializationType dataSerializationTypeBackup = dataSerializationTypeCore;

			#region Road

			DataSerializationTypeCore = BDataSerializationType.RoadAnbrinoZa;
			result &= Extension.Revit.Parameters.RemoveFromHost(host);

			#endregion

			#region BridgeElements

			DataSerializationTypeCore = BDataSerializationType.BridgeElements;
			result &= Extension.Revit.Parameters.RemoveFromHost(host);

			#endregion

			DataSerializationTypeCore = dataSerializationTypeBackup;

			#region Finish

			return result;

			#endregion
		}

		#endregion

		#region Propert(y|ies)

		public virtual FamilyInstance Road
		{
			get { return roadCore; }
			set { roadCore = value; }
		}

		public virtual Element Host
		{
			get { return hostCore; }
			set { hostCore = value; }
		}

		public virtual ISerializable Other
		{
			get { return otherCore; }
			set { otherCore = value; }
		}

		/// <summary>
		/// The road's element id as a decimal string, or null with no road; Deserialize parses this
		/// form back through Extension.Data.RoadHostId.
		/// </summary>
		public virtual string RoadHostId
		{
			get
			{
				if (Road != null)
				{
					return Road.Id.IntegerValue.ToString();
				}
				return null;
			}
		}

		/// <summary>
		/// The setter is protected, so outside callers can change the current type only through the
		/// methods that restore it.
		/// </summary>
		protected virtual BDataSerializationType DataSerializationTypeCore
		{
			get { return dataSerializationTypeCore; }
			set { dataSerializationTypeCore = value; }
		}

		/// <summary>
		/// READ ONLY PROPERTY
		/// </summary>
		public virtual BDataSerializationType DataSerializationType
		{
			get { return DataSerializationTypeCore; }
		}

		#endregion

		#region IBData

		/// <summary>
		/// Each explicit IBData member passes a null host to ThrowArgumentNullException and a host
		/// that is not an Element to ThrowInvalidCastException, then calls the typed overload.
		/// </summary>
		bool IBData.SerializeOther(object host)
		{
			if (host == null)
			{
				BException.ThrowArgumentNullException(BException.ArgumentName.Host);
			}
			Element hostNew = host as Element;
			if (hostNew == null)
			{
				BException.ThrowInvalidCastException(BException.ArgumentName.Host, host.GetType(), typeof(Element));
			}
			return SerializeOther(hostNew);
		}

		bool IBData.SerializeOther(object host, ISerializable other)
		{
			if (host == null)
			{
				BException.ThrowArgumentNullException(BException.ArgumentName.Host);
			}
			Element hostNew = host as Element;
			if (hostNew == null)
			{
				BException.ThrowInvalidCastException(BException.ArgumentName.Host, host.GetType(), typeof(Element));
			}
			return SerializeOther(hostNew, other);
		}

		bool IBData.DeserializeOther(object host)
		{
			if (host == null)
			{
				BException.ThrowArgumentNullException(BException.ArgumentName.Host);
			}
			Element hostNew = host as Element;
			if (hostNew == null)
			{
				BException.ThrowInvalidCastException(BException.ArgumentName.Host, host.GetType(), typeof(Element));
			}
			return DeserializeOther(hostNew);
		}

		bool IBData.DeserializeOther(object host, out ISerializable other)
		{
			if (host == null)
			{
				BException.ThrowArgumentNullException(BException.ArgumentName.Host);
			}
			Element hostNew = host as Element;
			if (hostNew == null)
			{
				BException.ThrowInvalidCastException(BException.ArgumentName.Host, host.GetType(), typeof(Element));
			}
			return DeserializeOther(hostNew, out other);
		}

		/// <summary>
		/// Checks the host in the same way, then forwards to the typed ClearSerialization.
		/// </summary>
		bool IBData.ClearSerialization(object host)
		{
			if (host == null)
			{
				BException.ThrowArgumentNullException(BException.ArgumentName.Host);
			}
			Element hostNew = host as Element;
			if (hostNew == null)
			{
				BException.ThrowInvalidCastException(BException.ArgumentName.Host, host.GetType(), typeof(Element));
			}
			return ClearSerialization(hostNew);
		}

		#endregion
	}
}

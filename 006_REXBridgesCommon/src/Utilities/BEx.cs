/*
 * Collects extension and helper methods shared across the bridge code. These are lazy filters over
 * element, parameter and plane sequences, bit tests on side and serialization flag enums, and
 * conversions from untyped enumerations into lists and collections. There are also lookups in
 * SerializationInfo and in a dictionary carried by StreamingContext, Base64-over-BinaryFormatter
 * storage of objects inside SerializationInfo, comparisons of unit display definitions, and
 * recursive searches of Windows Forms control trees. Most filters are iterator methods, so their
 * null guards and predicates run only when the result is enumerated. Each Serialize and
 * Deserialize pair must use the same name prefix, since the keys written by one are what the other
 * reads.
 */
namespace REX.Bridges.Common.Utilities
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.IO;
	using System.Runtime.Serialization;
	using System.Runtime.Serialization.Formatters.Binary;
	using System.Windows.Forms;
	using REX.Bridges.Common.Bridge;
	using REX.Bridges.Common.Bridge.ElementCategory;
	using REX.Bridges.Common.Bridge.Interfaces;
	using REX.Bridges.Common.Collections;
	using REX.Bridges.Common.Extension;
	using REX.Bridges.Common.Geometry;
	using REX.Bridges.Common.Resources.Dialogs;
	using REX.Bridges.Common.Resources.Dialogs.Bridge;
	using REX.Bridges.Common.Resources.Dialogs.Common;
	using REX.Common;
	using Autodesk.REX.Controls;
	using Autodesk.REX.Controls.Common;

	/// <summary>
	/// The bridge extention.
	/// </summary>
	public static class BEx
	{
		#region Public Methods

		#region BElement

		/// <summary>
		/// Passes the non-null items through in their original order; items itself must be
		/// non-null.
		/// </summary>
		public static IEnumerable<T> GetNotNull<T>(this IEnumerable<T> items) where T : class
		{
			foreach (T item in items)
			{
				if (item != null)
					yield return item;
			}
		}

		/// <summary>
		/// Flattens an element tree depth-first in pre-order: each element is yielded before the
		/// elements from its GetElements, which are expanded the same way. For A with children B
		/// and C, where B has child D, the order is A, B, D, C. A null sequence at any level yields
		/// nothing, so a GetElements that returns null ends the recursion there.
		/// </summary>
		public static IEnumerable<BElement> GetAll(this IEnumerable<BElement> elements)
		{
			if (elements != null)
			{
				foreach (BElement item in elements)
				{
					yield return item;

					foreach (BElement child in BEx.GetAll(item.GetElements()))
					{
						yield return child;
					}
				}
			}
		}

		/// <summary>
		/// Keeps only elements whose runtime type implements IBCreatableElement; null entries fail
		/// the is test and are dropped.
		/// </summary>
		public static IEnumerable<BElement> GetCreatable(this IEnumerable<BElement> elements)
		{
			if (elements != null)
			{
				foreach (BElement element in elements)
				{
					if (element is IBCreatableElement)
						yield return element;
				}
			}
		}

		/// <summary>
		/// Keeps parameters whose BridgeName is neither null nor empty.
		/// </summary>
		public static IEnumerable<IBParameter> GetWithBridgeName(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (!string.IsNullOrEmpty(parameter.BridgeName))
						yield return parameter;
				}
			}
		}

		/// <summary>
		/// Matches BridgeName with ordinal string equality; a null or empty bridgeName yields
		/// nothing, so parameters without a bridge name can't be selected through this overload.
		/// </summary>
		public static IEnumerable<IBParameter> GetWithBridgeName(this IEnumerable<IBParameter> parameters, string bridgeName)
		{
			if (parameters != null && !string.IsNullOrEmpty(bridgeName))
			{
				foreach (var parameter in parameters)
				{
					if (parameter.BridgeName == bridgeName)
						yield return parameter;
				}
			}
		}

		/// <summary>
		/// GetWithName and GetWithNoName split any sequence between them, with a null Name and an
		/// empty Name both counting as no name.
		/// </summary>
		public static IEnumerable<IBParameter> GetWithName(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (!string.IsNullOrEmpty(parameter.Name))
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetWithNoName(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (string.IsNullOrEmpty(parameter.Name))
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetVisible(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (parameter.Visible)
						yield return parameter;
				}
			}
		}

		/// <summary>
		/// The Mass, CrossSection and RevitXml flags each have a pair of opposite filters, and
		/// within a pair each parameter lands in exactly one of the two results.
		/// </summary>
		public static IEnumerable<IBParameter> GetMass(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (parameter.Mass)
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetNotMass(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (!parameter.Mass)
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetCrossSection(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (parameter.CrossSection)
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetNotCrossSection(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (!parameter.CrossSection)
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetRevitXml(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (parameter.RevitXml)
						yield return parameter;
				}
			}
		}

		public static IEnumerable<IBParameter> GetNotRevitXml(this IEnumerable<IBParameter> parameters)
		{
			if (parameters != null)
			{
				foreach (var parameter in parameters)
				{
					if (!parameter.RevitXml)
						yield return parameter;
				}
			}
		}

		/// <summary>
		/// Treats a RevitId above zero as having a Revit id; GetNoRevit takes ids below one, so for
		/// whole-number ids the two filters split the input between them, with 0 and negatives on
		/// the GetNoRevit side.
		/// </summary>
		public static IEnumerable<BElement> GetRevit(this IEnumerable<BElement> elements)
		{
			if (elements != null)
			{
				foreach (BElement element in elements)
				{
					if (element.RevitId > 0)
						yield return element;
				}
			}
		}

		public static IEnumerable<BElement> GetNoRevit(this IEnumerable<BElement> elements)
		{
			if (elements != null)
			{
				foreach (var element in elements)
				{
					if (element.RevitId < 1)
						yield return element;
				}
			}
		}

		/// <summary>
		/// Selects by runtime type BMassElement, types derived from it included, rather than by a
		/// flag as the parameter GetMass does.
		/// </summary>
		public static IEnumerable<BElement> GetMass(this IEnumerable<BElement> elements)
		{
			if (elements != null)
			{
				foreach (var element in elements)
				{
					if (element is BMassElement)
						yield return element;
				}
			}
		}

		public static IEnumerable<BElement> GetDrawable(this IEnumerable<BElement> elements)
		{
			if (elements != null)
			{
				foreach (var element in elements)
				{
					if (element.Drawable)
						yield return element;
				}
			}
		}

		/// <summary>
		/// IsInner, IsLeft, IsRight and IsOuter are true when side shares any bit with the named
		/// flag, whereas IsFront and IsBack need every bit of Front or Back set; the two forms
		/// differ only for flags made of several bits.
		/// </summary>
		public static bool IsInner(this BElementSide side)
		{
			return (side & BElementSide.Inner) != 0;
		}

		public static bool IsLeft(this BElementSide side)
		{
			return (side & BElementSide.Left) != 0;
		}

		public static bool IsRight(this BElementSide side)
		{
			return (side & BElementSide.Right) != 0;
		}

		public static bool IsOuter(this BElementSide side)
		{
			return (side & BElementSide.Outer) != 0;
		}

		/// <summary>
		/// Combines the Front and Back tests, so a side carrying either flag qualifies.
		/// </summary>
		public static bool IsFrontOrBack(this BElementSide side)
		{
			return side.IsFront() || side.IsBack();
		}

		public static bool IsLeftOrRight(this BElementSide side)
		{
			return side.IsLeft() || side.IsRight();
		}

		public static bool IsFront(this BElementSide side)
		{
			return (side & BElementSide.Front) == BElementSide.Front;
		}

		public static bool IsBack(this BElementSide side)
		{
			return (side & BElementSide.Back) == BElementSide.Back;
		}

		#endregion

		#region ElementCategories

		/// <summary>
		/// Returns the first category whose runtime type equals type exactly; a subclass of type
		/// doesn't match, and null comes back when nothing matches.
		/// </summary>
		public static BElementCategory Find(this IEnumerable<BElementCategory> categories, Type type)
		{
			foreach (BElementCategory category in categories)
			{
				if (category.GetType() == type)
					return category;
			}

			return null;
		}

		/// <summary>
		/// Compares the runtime type of each category's ElementCategoryType with the runtime type
		/// of the given object, so two distinct instances of one category-type class match each
		/// other; the first such category wins.
		/// </summary>
		public static BElementCategory Find(this IEnumerable<BElementCategory> categories, IBElementCategoryType type)
		{
			foreach (BElementCategory category in categories)
			{
				if (category.ElementCategoryType.GetType() == type.GetType())
					return category;
			}

			return null;
		}

		#endregion

		#region Collections

		#region AsEnumerable

		/// <summary>
		/// Drains the enumerator from its current position without resetting it, so the sequence
		/// yields its entries only once; entries that aren't T, nulls included, are skipped.
		/// </summary>
		public static IEnumerable<T> AsEnumerable<T>(this IEnumerator enumerator) where T : class
		{
			while (enumerator.MoveNext())
			{
				object item = enumerator.Current;
				T item_T = item as T;
				if (item_T != null)
					yield return item_T;
			}
		}

		/// <summary>
		/// Unlike the generic overload, passes every entry through, nulls included.
		/// </summary>
		public static IEnumerable AsEnumerable(this IEnumerator enumerator)
		{
			while (enumerator.MoveNext())
			{
				yield return enumerator.Current;
			}
		}

		/// <summary>
		/// Casts with as, so entries of other types and nulls are dropped rather than raising an
		/// exception.
		/// </summary>
		public static IEnumerable<T> AsEnumerable<T>(this IEnumerable collection) where T : class
		{
			foreach (object item in collection)
			{
				T item_T = item as T;
				if (item_T != null)
					yield return item_T;
			}
		}

		#endregion

		#region AsReadOnly

		public static BReadOnlyCollection<T> AsReadOnly<T>(this IEnumerator enumerator) where T : class
		{
			BCollection<T> collection = new BCollection<T>(enumerator.AsEnumerable<T>());

			return collection.AsReadOnly();
		}

		/// <summary>
		/// Goes through AsEnumerable&lt;object&gt;, whose as-test drops null entries, so only the
		/// non-null entries reach the collection.
		/// </summary>
		public static BReadOnlyCollection<object> AsReadOnly(this IEnumerator enumerator)
		{
			BCollection collection = new BCollection(enumerator.AsEnumerable<object>());

			return collection.AsReadOnly();
		}

		public static BReadOnlyCollection<T> AsReadOnly<T>(this IEnumerable collection) where T : class
		{
			BCollection<T> collectionT = new BCollection<T>(collection.AsEnumerable<T>());

			return collectionT.AsReadOnly();
		}

		public static BReadOnlyCollection<T> AsReadOnly<T>(this IEnumerable<T> collection) where T : class
		{
			BCollection<T> collectionT = new BCollection<T>(collection);

			return collectionT.AsReadOnly();
		}

		#endregion

		#region ToCollection

		public static BCollection<T> ToCollection<T>(this IEnumerator enumerator) where T : class
		{
			BCollection<T> collection = new BCollection<T>(enumerator.AsEnumerable<T>());

			return collection;
		}

		/// <summary>
		/// Like the read-only variant, filters through AsEnumerable&lt;object&gt; and so leaves
		/// null entries out.
		/// </summary>
		public static BCollection ToCollection(this IEnumerator enumerator)
		{
			BCollection collection = new BCollection(enumerator.AsEnumerable<object>());

			return collection;
		}

		public static BCollection<T> ToCollection<T>(this IEnumerable collection) where T : class
		{
			BCollection<T> collectionT = new BCollection<T>(collection.AsEnumerable<T>());

			return collectionT;
		}

		public static BCollection<T> ToCollection<T>(this IEnumerable<T> collection) where T : class
		{
			BCollection<T> collectionT = new BCollection<T>(collection);

			return collectionT;
		}

		#endregion

		#region ToList

		/// <summary>
		/// The list is filled from the filtered sequence, so entries that aren't T are left out and
		/// the list can be shorter than the source.
		/// </summary>
		public static List<T> ToList<T>(this IEnumerator enumerator) where T : class
		{
			List<T> list = new List<T>(enumerator.AsEnumerable<T>());

			return list;
		}

		public static List<T> ToList<T>(this IEnumerable collection) where T : class
		{
			List<T> list = new List<T>(collection.AsEnumerable<T>());

			return list;
		}

		public static List<T> ToList<T>(this IEnumerable<T> collection) where T : class
		{
			List<T> list = new List<T>(collection);

			return list;
		}

		#endregion

		#region Contains

		/// <summary>
		/// Both shortcut overloads pass a null comparer, which the full overload replaces with
		/// EqualityComparer&lt;T&gt;.Default.
		/// </summary>
		public static bool Contains<T>(this IEnumerable<T> collection, params T[] items)
		{
			return collection.Contains(null, items);
		}

		public static bool Contains<T>(this IEnumerable<T> collection, IEnumerable<T> items)
		{
			return collection.Contains(null, items);
		}

		public static bool Contains<T>(this IEnumerable<T> collection, IEqualityComparer<T> comparer, params T[] items)
		{
			return collection.Contains(comparer, (IEnumerable<T>)items);
		}

		/// <summary>
		/// Returns true only when every element of items is found in collection. Each item rescans
		/// collection from the start, so collection is enumerated once per item and must support
		/// repeated enumeration; cost grows with the product of both sizes. An empty items sequence
		/// leaves contains false. Example: collection {1, 2, 3} with items {2, 3} gives true; with
		/// items {2, 5} the scan for 5 finds nothing and the loop stops with false.
		/// </summary>
		public static bool Contains<T>(this IEnumerable<T> collection, IEqualityComparer<T> comparer, IEnumerable<T> items)
		{
			if (comparer == null)
			{
				comparer = EqualityComparer<T>.Default;
			}

			bool contains = false;

			foreach (T item in items)
			{
				// Lookup if contains on collection.

				contains = false;

				// Keeps scanning after a match; the flag only goes from false to true inside this
				// loop, so the outcome is unaffected.
				foreach (T itemLookup in collection)
				{
					if (comparer.Equals(item, itemLookup))
					{
						contains = true;
					}
				}

				// Check if collection not contains a T item, no need to verify the others in list.

				if (!contains)
				{
					break;
				}
			}

			return contains;
		}

		#endregion

		#endregion

		#region Serialization

		#region SerializationInfo

		/// <summary>
		/// Walks the entries because GetValue throws SerializationException for a missing name. An
		/// entry counts when its name matches and its stored ObjectType is assignable to type, so a
		/// value stored as a derived type satisfies a request for its base type.
		/// </summary>
		public static bool Contains(this SerializationInfo info, string name, Type type)
		{
			foreach (SerializationEntry entry in info)
			{
				if (entry.Name == name && type.IsAssignableFrom(entry.ObjectType))
					return true;
			}

			return false;
		}

		/// <summary>
		/// Returns default(T) when the name is absent or its stored type doesn't fit T, for example
		/// 0 for int; Deserialize relies on this to read a missing count as 0.
		/// </summary>
		public static T GetValueOrDefault<T>(this SerializationInfo info, string name)
		{
			T value;

			BEx.TryGetValue<T>(info, name, out value);

			return value;
		}

		/// <summary>
		/// Checks with Contains first so that GetValue is called only for an entry known to exist
		/// with a compatible type.
		/// </summary>
		public static bool TryGetValue<T>(this SerializationInfo info, string name, out T value)
		{
			if (info.Contains(name, typeof(T)))
			{
				value = (T)info.GetValue(name, typeof(T));

				return true;
			}

			value = default(T);

			return false;
		}

		#endregion

		#region StreamingContext

		/// <summary>
		/// The StreamingContext helpers treat Context as an optional Dictionary&lt;string,
		/// object&gt;; when Context is anything else, including null, they answer false, default(T)
		/// or null.
		/// </summary>
		public static bool Contains(this StreamingContext context, string name)
		{
			Dictionary<string, object> dic = context.Context as Dictionary<string, object>;

			bool contains = false;

			if (dic != null)
			{
				contains = dic.ContainsKey(name);
			}

			return contains;
		}

		/// <summary>
		/// A key holding null counts as absent here, because IsInstanceOfType returns false for
		/// null.
		/// </summary>
		public static bool Contains(this StreamingContext context, string name, Type type)
		{
			Dictionary<string, object> dic = context.Context as Dictionary<string, object>;

			bool contains = false;

			if (dic != null)
			{
				contains = dic.ContainsKey(name);

				if (contains)
				{
					object value = dic[name];
					contains = type.IsInstanceOfType(value);
				}
			}

			return contains;
		}

		public static T GetValueOrDefault<T>(this StreamingContext context, string name)
		{
			T value;

			BEx.TryGetValue<T>(context, name, out value);

			return value;
		}

		public static bool IsDictionarised(this StreamingContext context)
		{
			bool isDictionarised = context.Context is Dictionary<string, object>;

			return isDictionarised;
		}

		/// <summary>
		/// Assigns value only after the is test succeeds; a stored null fails that test, so the
		/// method returns false with value left at default(T).
		/// </summary>
		public static bool TryGetValue<T>(this StreamingContext context, string name, out T value)
		{
			Dictionary<string, object> dic = context.Context as Dictionary<string, object>;

			bool contains = false;

			value = default(T);

			if (dic != null)
			{
				contains = dic.ContainsKey(name);

				if (contains)
				{
					object valueObj = dic[name];
					contains = valueObj is T;

					if (contains)
					{
						value = (T)valueObj;
					}
				}
			}

			return contains;
		}

		public static Dictionary<string, object> GetDictionary(this StreamingContext context)
		{
			Dictionary<string, object> dic = context.Context as Dictionary<string, object>;

			return dic;
		}

		#endregion
		#endregion

		#region Collections

		#region serialize

		/// <summary>
		/// Reads the layout written by the IList Serialize below: an int under name + "Count" and
		/// one Base64 string per item under name + index, so name "Items" gives keys "ItemsCount",
		/// "Items0", "Items1". Each string is decoded and deserialized by a BinaryFormatter that
		/// carries the given context and uses REXSerializationBinder for type binding, and the
		/// result is appended to items. The return value is the stored count, not the number of
		/// items added.
		/// </summary>
		public static int Deserialize(SerializationInfo info, StreamingContext context, string name, IList items)
		{
			BinaryFormatter formatter = new BinaryFormatter(null, context);
			formatter.Binder = new REXSerializationBinder();

			int count = info.GetValueOrDefault<int>(name + "Count");

			// A missing count reads as 0, so nothing is read and 0 is returned.
			if (count > 0)
			{
				for (int i = 0; i < count; i++)
				{
					string valueStr = info.GetValueOrDefault<string>(name + i);

					using (MemoryStream stream = new MemoryStream())
					{
						byte[] itemBytes = Convert.FromBase64String(valueStr);

						// An entry that decodes to no bytes is skipped but still counted in the
						// returned value.
						if (itemBytes.Length > 0)
						{
							stream.Write(itemBytes, 0, itemBytes.Length);
							stream.Position = 0;
							object item = formatter.Deserialize(stream);
							items.Add(item);
						}
					}
				}
			}

			return count;
		}

		/// <summary>
		/// Writes name + "Count" first, then each item as a Base64 string of its BinaryFormatter
		/// bytes under name + its zero-based position. AddValue rejects a name already present, so
		/// a prefix can be used once per SerializationInfo. Prefixes that differ only by trailing
		/// digits can also collide, as "Items" at index 10 and "Items1" at index 0 both write
		/// "Items10".
		/// </summary>
		public static int Serialize(SerializationInfo info, StreamingContext context, string name, IList items)
		{
			BinaryFormatter formatter = new BinaryFormatter(null, context);

			info.AddValue(name + "Count", items.Count);

			int count = 0;

			foreach (var item in items)
			{
				string itemStr = null;

				using (MemoryStream stream = new MemoryStream())
				{
					formatter.Serialize(stream, item);
					byte[] itemBytes = stream.ToArray();
					itemStr = Convert.ToBase64String(itemBytes);
				}

				info.AddValue(name + count, itemStr);
				count++;
			}

			return count;
		}

		/// <summary>
		/// Writes nothing for a null item, so the single-item Deserialize later finds no entry and
		/// returns null.
		/// </summary>
		public static void Serialize(SerializationInfo info, StreamingContext context, string name, object item)
		{
			if (item != null)
			{
				BinaryFormatter formatter = new BinaryFormatter(null, context);
				string itemStr = null;

				using (MemoryStream stream = new MemoryStream())
				{
					formatter.Serialize(stream, item);
					byte[] itemBytes = stream.ToArray();
					itemStr = Convert.ToBase64String(itemBytes);
				}

				info.AddValue(name, itemStr);
			}
		}

		/// <summary>
		/// Reads one Base64 string written by the single-item Serialize; a missing entry becomes an
		/// empty string, decodes to zero bytes and returns null without reaching the formatter.
		/// </summary>
		public static object Deserialize(SerializationInfo info, StreamingContext context, string name)
		{
			BinaryFormatter formatter = new BinaryFormatter(null, context);
			formatter.Binder = new REXSerializationBinder();
			string itemStr = info.GetValueOrDefault<string>(name);

			using (MemoryStream stream = new MemoryStream())
			{
				var itemBytes = Convert.FromBase64String(itemStr ?? string.Empty);

				if (itemBytes.Length > 0)
				{
					stream.Write(itemBytes, 0, itemBytes.Length);
					stream.Position = 0;
					object item = formatter.Deserialize(stream);

					return item;
				}
			}

			return null;
		}

		#endregion

		#endregion

		#region DisplayDefinition

		/// <summary>
		/// Two nulls are equal, a single null is not, and otherwise all seven display properties
		/// must match with ==. Every object has an instance Equals(object), so a.Equals(b) binds to
		/// that method instead of this extension; this comparison runs when called as BEx.Equals(a,
		/// b).
		/// </summary>
		public static bool Equals(this REXDFM.DisplayDefinition displayDefinition, REXDFM.DisplayDefinition other)
		{
			if (other == null)
			{
				return displayDefinition == null;
			}
			else
			{
				if (displayDefinition == null)
				{
					return false;
				}
				else
				{
					return
					displayDefinition.DisplayType == other.DisplayType &&
					displayDefinition.EngineeringFormat == other.EngineeringFormat &&
					displayDefinition.Power == other.Power &&
					displayDefinition.RoundingIncrement == other.RoundingIncrement &&
					displayDefinition.Separator == other.Separator &&
					displayDefinition.UnitDefinition == other.UnitDefinition &&
					displayDefinition.UnitSymbol == other.UnitSymbol;
				}
			}
		}

		#endregion

		#region BEditBox

		/// <summary>
		/// A null edit box equals only a null definition; otherwise its UnitsDefinition is compared
		/// with other under the same null rules and seven-property test as the overload above. As
		/// there, editBox.Equals(other) reaches object.Equals, so the call must be written as
		/// BEx.Equals.
		/// </summary>
		public static bool Equals(this BEditBox editBox, REXDFM.DisplayDefinition other)
		{
			if (editBox == null)
			{
				return (other == null);
			}
			else
			{
				REXDFM.DisplayDefinition dd = editBox.UnitsDefinition;

				if (other == null)
				{
					return dd == null;
				}
				else
				{
					if (dd == null)
					{
						return false;
					}
					else
					{
						return
						dd.DisplayType == other.DisplayType &&
						dd.EngineeringFormat == other.EngineeringFormat &&
						dd.Power == other.Power &&
						dd.RoundingIncrement == other.RoundingIncrement &&
						dd.Separator == other.Separator &&
						dd.UnitDefinition == other.UnitDefinition &&
						dd.UnitSymbol == other.UnitSymbol;
					}
				}
			}

		}

		#endregion

		#region Value

		public static double AsDouble(this object value)
		{
			double valueDouble = 0;

			IConvertible convertibleValue = value as IConvertible;

			if (value is double)
			{
				valueDouble = (double)value;
			}
			else if (convertibleValue != null && !(value is DBNull))
			{
				valueDouble = convertibleValue.ToDouble(null);
			}

			return valueDouble;
		}

		/// <summary>
		/// Keeps a string as it is, calls ToString on any other non-null value and returns null for
		/// null.
		/// </summary>
		public static string AsString(this object value)
		{
			string valueString = value as string;

			if (valueString == null && value != null)
			{
				valueString = value.ToString();
			}

			return valueString;
		}

		public static bool IsDouble(this object value)
		{
			IConvertible convertibleValue = value as IConvertible;

			bool isDouble = convertibleValue != null;

			if (isDouble && !(value is DBNull))
			{
				try
				{
					convertibleValue.ToDouble(null);
				}
				catch (Exception)
				{
					isDouble = false;
				}
			}

			isDouble = (value is double) ? true : isDouble;

			return isDouble;
		}

		/// <summary>
		/// Exact-type list of ten numeric types: decimal, bool and char give false, as do nullable
		/// forms such as Nullable&lt;int&gt;.
		/// </summary>
		public static bool IsDoubleType(this Type type)
		{
			if (type == typeof(Double) ||
				type == typeof(Single) ||
				type == typeof(Int32) ||
				type == typeof(Int64) ||
				type == typeof(Int16) ||
				type == typeof(Byte) ||
				type == typeof(UInt32) ||
				type == typeof(UInt64) ||
				type == typeof(UInt16) ||
				type == typeof(SByte))
			{
				return true;
			}

			return false;
		}

		#endregion

		#region GridValue

		/// <summary>
		/// Moves each column from index 1 on to display position 0 and then back to the position it
		/// had, so the grid re-applies that position; the column at index 0 is never moved.
		/// </summary>
		public static void RefreshDisplayIndexes(this DataGridView dataGridView)
		{
			for (int i = 1; i < dataGridView.Columns.Count; i++)
			{
				DataGridViewColumn dataGridViewColumn = dataGridView.Columns[i];

				int displayIndex = dataGridViewColumn.DisplayIndex;
				dataGridViewColumn.DisplayIndex = 0;
				dataGridViewColumn.DisplayIndex = displayIndex;
			}
		}

		#endregion

		#region Extension

		/// <summary>
		/// With a non-zero mask, true when the two values share any bit. A zero mask instead tests
		/// whether the value is even, that is whether its lowest bit is clear: 4 gives true and 5
		/// gives false.
		/// </summary>
		public static bool Contains(this BDataSerializationType dataSerializationType, BDataSerializationTypes dataSerializationTypes)
		{
			bool value = false;

			if (dataSerializationTypes == 0)
			{
				value = ((int)dataSerializationType % 2) == 0;
			}
			else
			{
				value = (((int)dataSerializationType & (int)dataSerializationTypes) != 0);
			}

			return value;
		}

		/// <summary>
		/// Reinterprets the integer value of the plural flags type as the singular enum through
		/// Enum.ToObject without changing any bits, so the result may be a combination with no
		/// named member.
		/// </summary>
		public static BDataSerializationType Compact(this BDataSerializationTypes dataSerializationTypes)
		{
			BDataSerializationType value = (BDataSerializationType)Enum.ToObject(typeof(BDataSerializationType), (int)dataSerializationTypes);

			return value;
		}

		/// <summary>
		/// ORs both plural values before the conversion, so values 1 and 4 give 5.
		/// </summary>
		public static BDataSerializationType Compact(this BDataSerializationTypes value, BDataSerializationTypes dataSerializationTypes)
		{
			dataSerializationTypes |= value;
			BDataSerializationType compacted = (BDataSerializationType)Enum.ToObject(typeof(BDataSerializationType), (int)dataSerializationTypes);

			return compacted;
		}

		/// <summary>
		/// Same union, with the first operand already in the singular type.
		/// </summary>
		public static BDataSerializationType Compact(this BDataSerializationType value, BDataSerializationTypes dataSerializationTypes)
		{
			BDataSerializationType compacted = (BDataSerializationType)Enum.ToObject(typeof(BDataSerializationType), (int)dataSerializationTypes | (int)value);

			return compacted;
		}

		#endregion

		#region UnitObject

		/// <summary>
		/// Works through reflection. It finds REXDFM's non-public instance method
		/// GetObject(IUnitObject) and calls it on the extension's DFM with this control. It then
		/// reads the non-public field EventUserValidate from the returned object, invokes that
		/// UserValidation delegate with 2 and the control, and returns the delegate. It therefore
		/// depends on those members keeping these exact names and signatures. A null control or
		/// Extension returns null without calling anything.
		/// </summary>
		public static UserValidation GetUserValidationReflection(this IBUnitObjectExtensionControl unitObjectExtensionControl)
		{
			if (unitObjectExtensionControl != null && unitObjectExtensionControl.Extension != null)
			{
				var findUnitObjectReflected = typeof(REXDFM).GetMethod("GetObject", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic, null, new Type[] { typeof(IUnitObject) }, null);

				var uoUnitObject = findUnitObjectReflected.Invoke(unitObjectExtensionControl.Extension.DFM, new object[] { unitObjectExtensionControl });

				var userValidateReflected = uoUnitObject.GetType().GetField("EventUserValidate", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);

				object userValidateObj = userValidateReflected.GetValue(uoUnitObject);

				UserValidation userValidate = userValidateObj as UserValidation;

				userValidate(2, (IUnitObject)unitObjectExtensionControl);

				return userValidate;
			}

			return null;
		}

		#endregion

		#region IUnitObject

		/// <summary>
		/// Accepts an object that implements IBUnitObjectExtensionControl itself, or a Control
		/// whose Tag holds one; anything else, null included, yields null.
		/// </summary>
		public static IBUnitObjectExtensionControl AsUnitObjectExtensionControl(this IUnitObject unitObject)
		{
			IBUnitObjectExtensionControl tabbedDialog = unitObject as IBUnitObjectExtensionControl;

			if (tabbedDialog != null)
				return tabbedDialog;

			Control unitObjectControl = unitObject as Control;

			if (unitObjectControl != null)
			{
				tabbedDialog = unitObjectControl.Tag as IBUnitObjectExtensionControl;
			}

			return tabbedDialog;
		}

		#endregion
		#endregion

		#region BridgeDomain

		#region BElementSide

		/// <summary>
		/// Same rule as the serialization-type Contains: any shared bit for a non-zero mask, and
		/// evenness when the mask is zero, so a side value of 2 with mask 0 gives true.
		/// </summary>
		public static bool Contains(this BElementSide elementSide, BElementSides elementSides)
		{
			bool value = false;

			if (elementSides == 0)
			{
				value = ((int)elementSide % 2) == 0;
			}
			else
			{
				value = (((int)elementSide & (int)elementSides) != 0);
			}

			return value;
		}

		/// <summary>
		/// Converts the plural side flags to the singular enum by integer value through
		/// Enum.ToObject, without changing any bits.
		/// </summary>
		public static BElementSide Compact(this BElementSides elementSides)
		{
			var value = (BElementSide)Enum.ToObject(typeof(BElementSide), (int)elementSides);

			return value;
		}

		public static BElementSide Compact(this BElementSides value, BElementSides elementSides)
		{
			elementSides |= value;
			var compacted = (BElementSide)Enum.ToObject(typeof(BElementSide), (int)elementSides);

			return compacted;
		}

		public static BElementSide Compact(this BElementSide value, BElementSides elementSides)
		{
			var compacted = (BElementSide)Enum.ToObject(typeof(BElementSide), (int)elementSides | (int)value);

			return compacted;
		}

		#endregion

		#endregion

		#region Dialogs

		/// <summary>
		/// elementsControl must be a Control to be found; when it isn't, or when the layout item or
		/// its Dialog is null, the answer is false.
		/// </summary>
		public static bool Contains(this REXLayoutItem layoutItem, IBElementsControl elementsControl)
		{
			bool contains = false;

			Control control = elementsControl as Control;

			if (layoutItem != null && layoutItem.Dialog != null && control != null)
			{
				contains = BEx.Contains(layoutItem.Dialog, control);
			}

			return contains;
		}

		/// <summary>
		/// Searches the layout item's Dialog with the Control Find below; a null item or Dialog
		/// gives null.
		/// </summary>
		public static T Find<T>(this REXLayoutItem layoutItem) where T : class
		{
			T controlFind = null;

			if (layoutItem != null && layoutItem.Dialog != null)
			{
				controlFind = layoutItem.Dialog.Find<T>();
			}

			return controlFind;
		}

		/// <summary>
		/// Compares by reference and recurses depth-first through Controls, so a control counts as
		/// contained in itself and in each of its ancestors.
		/// </summary>
		public static bool Contains(this Control parent, Control control)
		{
			if (parent == control)
				return true;

			foreach (Control fctrl in parent.Controls)
			{
				if (BEx.Contains(fctrl, control))
					return true;
			}

			return false;
		}

		#region Find

		/// <summary>
		/// Tests parent before its children and descends depth-first in Controls order, returning
		/// the first control assignable to T, parent included; null when the subtree has none.
		/// </summary>
		public static T Find<T>(this Control parent) where T : class
		{
			if (typeof(T).IsInstanceOfType(parent))
				return parent as T;

			foreach (Control fctrl in parent.Controls)
			{
				T fctrlT = fctrl.Find<T>();

				if (fctrlT != null)
					return fctrlT;
			}

			return null;
		}

		#endregion
		#endregion

		#region GraphicsPath

		/// <summary>
		/// Converts every curve with the same size and corner points and appends it with connect
		/// set to true, so the first figure of each added path joins the last figure already
		/// present; an empty list gives an empty path.
		/// </summary>
		public static GraphicsPath AsDrawable(this IList<BCurve> curves, Size size, BXyz topLeft, BXyz bottomRight)
		{
			GraphicsPath graphicsPath = new GraphicsPath();

			foreach (BCurve curve in curves)
			{
				GraphicsPath path = curve.AsDrawable(size, topLeft, bottomRight);
				graphicsPath.AddPath(path, true);
			}

			return graphicsPath;
		}

		#endregion

		#region Point

		/// <summary>
		/// Maps the point's X and Y onto the Y and Z axes by building (0, X, Y) and subtracting
		/// topLeft. Each axis is then divided by the extent bottomRight minus topLeft, and Y and Z
		/// are further multiplied by size.Width and size.Height while X is only divided. Example:
		/// topLeft (0, 0, 0), bottomRight (1, 10, 20), size 100 by 200 and point (5, 10) give
		/// relative (0, 5, 10) and result (0, 50, 100).
		/// </summary>
		public static BXyz FromDrawableYZ(this Point point, Size size, BXyz topLeft, BXyz bottomRight)
		{
			BXyz scale = bottomRight.Subtract(topLeft);
			BXyz xyzFor2D = new BXyz(0, point.X, point.Y);
			BXyz pointRelative = xyzFor2D.Subtract(topLeft);

			// Each zero extent goes to ThrowDivideByZeroException before that axis is divided, so
			// corners sharing the same X are rejected even though the point itself carries no X.
			if (scale.X == 0)
			{
				BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
			}
			double scaledX = pointRelative.X / scale.X;

			if (scale.Y == 0)
			{
				BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
			}
			double scaledY = (pointRelative.Y / scale.Y) * size.Width;

			if (scale.Z == 0)
			{
				BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
			}
			double scaledZ = (pointRelative.Z / scale.Z) * size.Height;

			BXyz xyz = new BXyz(scaledX, scaledY, scaledZ);

			return xyz;
		}

		#endregion

		#region BPlane

		/// <summary>
		/// Keeps planes whose Side passes BElementSide.Contains with sides, so a zero sides value
		/// selects planes with an even Side value; NotContaining below returns exactly the
		/// remaining planes.
		/// </summary>
		public static IEnumerable<BPlane> Containing(this IEnumerable<BPlane> planes, BElementSides sides)
		{
			if (planes != null)
			{
				foreach (var plane in planes)
				{
					if (plane.Side.Contains(sides))
						yield return plane;
				}
			}
		}

		public static IEnumerable<BPlane> NotContaining(this IEnumerable<BPlane> planes, BElementSides sides)
		{
			if (planes != null)
			{
				foreach (var plane in planes)
				{
					if (!plane.Side.Contains(sides))
						yield return plane;
				}
			}
		}

		#endregion
	}
}

/*
 * Parses and builds the flat string that lists an extension's modules. Items are joined by
 * <module>, and each item holds name, start, size and id joined by <data>. BuildExtensions writes
 * the format that GetExtensions reads back, and GetExtensionModule looks an item up by name.
 */
using System;

using System.Collections.Generic;


using Autodesk.Revit.UI;
using Autodesk.Revit.DB;

using Autodesk.REX.Common;

namespace REX.Common.Parameters
{
	public class REXExtensionModule
	{
		public string Name;
		public int Size;
		public int Start;
		public int Id;

		public const string TAG_MODULE = "<module>";
		public const string TAG_DATA = "<data>";

		public REXExtensionModule()
		{
			Size = -1;
			Start = -1;
			Id = -1;
		}

		/// <summary>
		/// Parses the whole string on each call and returns the first module whose name matches
		/// exactly, or null.
		/// </summary>
		protected REXExtensionModule GetExtensionModule(string Extensions, string Name)
		{
			List<REXExtensionModule> Extension = GetExtensions(Extensions);
			for (int i = 0; i < Extension.Count; i++)
			{
				if (Extension[i].Name == Name)
				{
					return Extension[i];
				}
			}
			return null;
		}

		public static List<REXExtensionModule> GetExtensions(string Extensions)
		{
			List<REXExtensionModule> ret = new List<REXExtensionModule>();
			// A null or empty string gives an empty list rather than one empty item.
			if (Extensions == null || Extensions == "")
				return ret;

			string[] Main;
			string[] Items;
			Main = Extensions.Split(new string[] { TAG_MODULE }, StringSplitOptions.None);
			foreach (string Item in Main)
			{
				REXExtensionModule var = new REXExtensionModule();
				// Each item needs at least four <data> parts, or indexing throws; non-numeric
				// parts make Convert throw. E.g. "Beam<data>0<data>120<data>7" gives Name Beam,
				// Start 0, Size 120, Id 7.
				Items = Item.Split(new string[]{ TAG_DATA }, StringSplitOptions.None);
				var.Name = Items[0];
				var.Start = Convert.ToInt32(Items[1]);
				var.Size = Convert.ToInt32(Items[2]);
				var.Id = Convert.ToInt32(Items[3]);
				ret.Add(var);
			}

			return ret;
		}

		public static string BuildExtensions(ref List<REXExtensionModule> Extensions)
		{
			string ret = "";
			foreach (REXExtensionModule Data in Extensions)
			{
				ret += Data.Name + TAG_DATA;
				ret += Data.Start.ToString() + TAG_DATA;
				ret += Data.Size.ToString() + TAG_DATA;
				ret += Data.Id.ToString();
				// Adds <module> after every item except the last, found by Equals, so the result
				// parses back with GetExtensions.
				if (!Data.Equals(Extensions[Extensions.Count - 1]))
					ret += TAG_MODULE;

			}
			return ret;
		}
	}
}

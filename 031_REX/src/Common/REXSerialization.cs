/*
 * Converts binary data to and from arrays of Base64 strings so it can be stored as text. A
 * BinaryWriter over a MemoryStream is filled, encoded and split into chunks; later the chunks are
 * joined, decoded and read back with a BinaryReader. The dictionary and integer-list helpers add a
 * count-prefixed layout on top of this, and Serialize and Deserialize embed a length-prefixed
 * BinaryFormatter blob.
 */
using System;

using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;


namespace REX.Common
{
	public class REXSerialization
	{
		/// <summary>
		/// Largest chunk length in characters; longer Base64 output is split into strings of this
		/// size.
		/// </summary>
		public const int SaveToStringLimit = 2147483646;

		//Create a reader
		public static BinaryReader CreateBinaryReader(ref string[] FromString)
		{
			// Joins the chunks in order, so the array must be passed exactly as SaveToString
			// produced it.
			List<char> b64string = new List<char>();
			for (int i = 0; i < FromString.Length; i++)
			{
				List<char> arr = new List<char>(FromString[i]);
				b64string.AddRange(arr);
			}
			MemoryStream mem = null;
			try
			{
				mem = new MemoryStream(Convert.FromBase64CharArray(b64string.ToArray(), 0, b64string.Count));
			}
			catch
			{
				// Any decoding error, such as an invalid character or a bad length, gives null
				// rather than an exception.
				return null;
			}
			if(mem == null)
				return null;
			BinaryReader br = new BinaryReader(mem);
			br.BaseStream.Seek(0, SeekOrigin.Begin);
			return br;
		}

		//Create a writer
		public static BinaryWriter CreateBinaryWriter()
		{
			MemoryStream mem = new MemoryStream();
			BinaryWriter br = new BinaryWriter(mem);
			return br;
		}

		/// <summary>
		/// Writes an Int64 byte count followed by the formatter's bytes, the layout Deserialize
		/// expects; returns false if the object cannot be serialized.
		/// </summary>
		public static bool Serialize(BinaryWriter Data, ISerializable obj)
		{
			try
			{
				IFormatter formatter = new BinaryFormatter();

				Stream theStream = new MemoryStream();
				formatter.Serialize(theStream, obj);

				Data.Write(theStream.Length);
				if (theStream.Length > 0)
				{
					// GetBuffer can be longer than the data, so only Length bytes are written.
					Data.Write(((MemoryStream)theStream).GetBuffer(), 0, (int)theStream.Length);
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		public static Object Deserialize(BinaryReader Data)
		{
			try
			{
				// Reads the Int64 prefix that Serialize wrote. A zero length gives null, and types
				// are resolved through REXSerializationBinder. Any failure, including a short
				// stream, returns null.
				Int64 Len = Data.ReadInt64();
				if (Len > 0)
				{
					byte[] Buffer = Data.ReadBytes((int)Len);

					IFormatter formatter = new BinaryFormatter();
					formatter.Binder = new REXSerializationBinder();
					Stream theStream = new MemoryStream(Buffer, 0, (int)Len);
					return formatter.Deserialize(theStream);
				}
				else
					return null;
			}
			catch
			{
				return null;
			}
		}

		public static bool SaveToString(ref string[] ToString, ref Dictionary<int, string> ListData)
		{
			BinaryWriter Writer = CreateBinaryWriter();

			if (ListData != null)
			{
				// Layout: an Int32 count, then for each entry an Int32 key and a length-prefixed
				// string. A null dictionary is written as count 0.
				Writer.Write((Int32)ListData.Count);
				foreach (Int32 key in ListData.Keys)
				{
					Writer.Write(key);
					Writer.Write(ListData[key]);
				}
			}
			else
			{
				Writer.Write((Int32)0);
			}
			bool result = SaveToString(ref ToString, Writer);

			Writer.Close();
			return result;
		}

		//The reference must have one string item of length > 0
		public static bool LoadFromString(ref string[] FromString, ref Dictionary<int, string> ListData)
		{
			// Entries are added to any that already exist, and a key already present makes Add
			// throw out of this method. Text that does not decode returns true with nothing
			// loaded.
			if (ListData == null)
				ListData = new Dictionary<int, string>();
			
			BinaryReader Reader = CreateBinaryReader(ref FromString);
			if (Reader == null)
				return true;
			int Count = Reader.ReadInt32();
			for (int i = 0; i < Count; i++)
			{
				ListData.Add(Reader.ReadInt32(), Reader.ReadString());
			}

			Reader.Close();
			return true;
		}

		public static bool SaveToString(ref string[] ToString, ref List<Int32> ListData)
		{
			BinaryWriter Writer = CreateBinaryWriter();

			if (ListData != null)
			{
				// Layout: an Int32 count followed by each value as an Int32.
				Writer.Write((Int32)ListData.Count);
				for(int i = 0; i < ListData.Count; i++)
				{
					Writer.Write((int)ListData[i]);
				}
			}
			else
			{
				Writer.Write((Int32)0);
			}
			bool result = SaveToString(ref ToString, Writer);

			Writer.Close();
			return result;
		}

		//The reference must have one string item of length > 0
		public static bool LoadFromString(ref string[] FromString, ref List<Int32> ListData)
		{
			if (ListData == null)
				ListData = new List<int>();

			// Values are appended; text that does not decode returns true with the list unchanged.
			BinaryReader Reader = CreateBinaryReader(ref FromString);
			if (Reader == null)
				return true;
			int Count = Reader.ReadInt32();
			for (int i = 0; i < Count; i++)
			{
				ListData.Add(Reader.ReadInt32());
			}

			Reader.Close();
			return true;
		}

		public static bool SaveToString(ref String[] ToString, BinaryWriter Data)
		{
			bool Ret = true;
			// Only a writer over a MemoryStream can be encoded. Any other stream returns false and
			// leaves ToString unchanged.
			MemoryStream SrcData = Data.BaseStream as MemoryStream;
			if (SrcData == null)
				return false;

			List<string> retstr = new List<string>();
			if (Ret)
			{
				Byte[] src = SrcData.ToArray();
				// The Base64 length is rounded up to a multiple of 4, e.g. 10 bytes: 13.33 → 13 →
				// 16, which equals 4 × ceil(10 / 3).
				long Len = (long)(src.Length * 4.0 / 3.0);
				if (Len % 4 != 0)
					Len += 4 - (Len % 4);
				char[] base64cs = null;
				try
				{
					base64cs = new char[Len];
					Convert.ToBase64CharArray(src, 0, src.Length, base64cs, 0);
				}
				catch
				{
					return false;
				}
				if (base64cs == null)
					return false;

				//Max Length possible 2147483646
				if (base64cs.Length > SaveToStringLimit)
				{
					int length = 0;
					// E.g. with limit L and 2L + 5 characters, the chunks are L, L, then 5.
					while (length + SaveToStringLimit < base64cs.Length)
					{
						retstr.Add(new string(base64cs, length, SaveToStringLimit));
						length += SaveToStringLimit;
					}
					if (length < base64cs.Length)
						retstr.Add(new string(base64cs, length, base64cs.Length - length));
				}
				else
				{
					retstr.Add(new string(base64cs));
				}
			}
			ToString = retstr.ToArray();
			return Ret;
		}

		/// <summary>
		/// Unlike CreateBinaryReader, this reports text that does not decode as false and returns
		/// the reader through Data.
		/// </summary>
		public static bool LoadFromString(ref String[] FromString, ref BinaryReader Data)
		{
			bool Ret = true;

			List<char> b64string = new List<char>();
			for (int i = 0; i < FromString.Length; i++)
			{
				List<char> arr = new List<char>(FromString[i]);
				b64string.AddRange(arr);
			}
			MemoryStream mem = null;
			try
			{
				mem = new MemoryStream(Convert.FromBase64CharArray(b64string.ToArray(), 0, b64string.Count));
			}
			catch
			{
				return false;
			}
			if(mem == null)
				return false;
			Data = new BinaryReader(mem);
			return Ret;
		}
	}
}

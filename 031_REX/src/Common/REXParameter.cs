/*
 * Describes one stored parameter. It is either a fixed slot chosen by ParameterType and named
 * after the enum member, or a free slot given by Guid and name. Its value sits in Object. MaxData
 * and MaxBuffer match the five Data and ten Buffer members.
 */
using System;


namespace REX.Common
{
	public class REXParameter
	{
		public enum ParameterType
		{
			Parameters = 0, //New methods
			Extension = 1,
			Id = 2,
			Group = 3,
			New = 4, //Do not used
			Data = 5,
			Data1 = 6,
			Data2 = 7,
			Data3 = 8,
			Data4 = 9,
			Position = 10, //Do not used
			Extensions = 11,
			Buffer = 12,
			Buffer1 = 13,
			Buffer2 = 14,
			Buffer3 = 15,
			Buffer4 = 16,
			Buffer5 = 17,
			Buffer6 = 18,
			Buffer7 = 19,
			Buffer8 = 20,
			Buffer9 = 21,
			Tag = 22,
			ViewId = 23
		};
		public enum ParameterState
		{
			Missing = 0x00000000,
			Ok = 0x00000001,
			Copied = 0x00000002,
			Other = 0x00000003
		};

		public const int MaxData = 5;
		public const int MaxBuffer = 10;

		public Guid Id;
		public String Name;
		public ParameterType Type;
		public Object Object;

		public REXParameter(ParameterType Type)
		{
			this.Type = Type;
			// E.g. ParameterType.Buffer3 gives the Name "Buffer3".
			Name = Type.ToString();
		}

		/// <summary>
		/// Type keeps its default here, Parameters (0).
		/// </summary>
		public REXParameter(Guid Id, String Name)
		{
			this.Id = Id;
			this.Name = Name;
		}
	};
}

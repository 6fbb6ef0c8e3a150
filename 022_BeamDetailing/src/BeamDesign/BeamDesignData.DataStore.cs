/*
 * Writes a beam design's detailing data to a binary stream, reads it back, and exposes the stored
 * collections through getters. DataStore.Save2 writes the enabled flag and then nine
 * count-prefixed collections, and Load2 reads them back in the same fixed order, so the two
 * methods must always change together. The collections hold DetailInfo records, nested lists of
 * contour segments that may contain nulls, and single or nested lists of curved rebar shapes; each
 * item writes and reads its own fields. DataHandler implements the IBeamModel contract of setup,
 * reset and stream serialization for an owning BeamDesignData.
 */
using System;
using System.Collections.Generic;
using System.IO;
using REX.Common;
using DetailModels;
using ContourSegments = ExportItems.ContourSegments;
using CurvedRebarShape = CurvedShapes.CurvedRebarShape;

namespace BeamDesign
{
	internal partial class BeamDesignData : REX.Common.REXData
	{
		#region Public

		/// <summary>
		/// Plain holder with public fields and no behaviour; it has no place in the DataStore
		/// stream layout.
		/// </summary>
		public class Descriptor
		{
			public string Label;
			public string Category;
			public string Key;
			public string Value;
			public int Priority;
			public double Weight;
			public double Scale;
		}

		/// <summary>
		/// Used data
		/// </summary>
		public partial class DataStore
		{
			/// <summary>
			/// Writes the data to the stream
			/// </summary>
			/// <param name="a">The writer</param>
			public void Save2(BinaryWriter a)
			{
				// The flag comes first in the stream as one byte, and Load2 reads it with
				// ReadBoolean before any count.
				a.Write(IsEnabled);

				// Every collection is prefixed by its element count as a 4-byte Int32, which Load2
				// uses as its loop bound.
				a.Write(Records.Count);
				foreach (DetailInfo detail in Records)
				{
					// The bytes between counts are laid out by DetailInfo itself, not by this
					// method.
					detail.Write(ref a);
				}

				a.Write(Grids.Count);
				foreach (List<ContourSegments> segments in Grids)
				{
					// Each inner list carries its own count, so grids of different lengths
					// round-trip; for example, one grid holding [s, null] writes 1, then 2, then
					// true, the bytes of s, then false.
					a.Write(segments.Count);
					for (int i = 0; i < segments.Count; i++)
					{
						// A null segment is kept as a presence flag of false instead of being
						// skipped, so the position of every segment inside its grid survives the
						// round trip.
						var isNull = segments[i] == null;
						a.Write(!isNull);
						if (!isNull)
						{
							segments[i].Write(ref a);
						}
					}
				}

                // ExtraRecords and ExtraGrids repeat the Records and Grids layout exactly, and
                // Load2 expects them at this point in the sequence.
                a.Write(ExtraRecords.Count);
                foreach (DetailInfo detail in ExtraRecords)
                {
                    detail.Write(ref a);
                }

                a.Write(ExtraGrids.Count);
                foreach (List<ContourSegments> segments in ExtraGrids)
                {
                    a.Write(segments.Count);
                    for (int i = 0; i < segments.Count; i++)
                    {
                        var isNull = segments[i] == null;
                        a.Write(!isNull);
                        if (!isNull)
                        {
                            segments[i].Write(ref a);
                        }
                    }
                }

                a.Write(Groups.Count);
                foreach (List<CurvedRebarShape> shapes in Groups)
                {
                    // Shape lists get no presence flag, so every element must be non-null; a null
                    // element would have Write called on it and throw.
                    a.Write(shapes.Count);
                    foreach (CurvedRebarShape shape in shapes)
                    {
                        shape.Write(ref a);
                    }
                }

				a.Write(SecondaryGroups.Count);
				foreach (List<CurvedRebarShape> shapes in SecondaryGroups)
				{
					a.Write(shapes.Count);
					foreach (CurvedRebarShape shape in shapes)
					{
						shape.Write(ref a);
					}
				}

                // Rows and Columns use the same count-prefixed nested layout as Groups and
                // SecondaryGroups.
                a.Write(Rows.Count);
                foreach (List<CurvedRebarShape> shapes in Rows)
                {
                    a.Write(shapes.Count);
                    foreach (CurvedRebarShape shape in shapes)
                    {
                        shape.Write(ref a);
                    }
                }

                a.Write(Columns.Count);
                foreach (List<CurvedRebarShape> shapes in Columns)
                {
                    a.Write(shapes.Count);
                    foreach (CurvedRebarShape shape in shapes)
                    {
                        shape.Write(ref a);
                    }
                }

				// Singles is the only flat shape list and the last block, so nothing follows it in
				// the stream.
				a.Write(Singles.Count);
				foreach (CurvedRebarShape shape in Singles)
				{
					shape.Write(ref a);
				}
			}
			/// <summary>
			/// Reads the data from the stream
			/// </summary>
			/// <param name="a">The reader</param>
			public void Load2(BinaryReader a)
			{
				// Each block is read in Save2 order; reading out of order would treat counts as
				// item data and the other way round.
				IsEnabled = a.ReadBoolean();

				// One innerCount serves every nested block, and each ReadInt32 sets it afresh
				// before it is used.
				int innerCount;

				// Items are appended to the existing lists without clearing them, so loading into
				// a store that already holds data adds to that data.
				int count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					DetailInfo detail = new DetailInfo();
					// A DetailInfo whose Read returns false is dropped, so Records can end up
					// shorter than the count that was written.
					if (detail.Read(ref a))
					{
						Records.Add(detail);
					}
				}
				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					List<ContourSegments> segments = new List<ContourSegments>();
					innerCount = a.ReadInt32();
					for (int j = 0; j < innerCount; j++)
					{
						ContourSegments segment = null;
						// The presence flag written by Save2 decides whether a segment is read;
						// false leaves a null placeholder at the same position.
						if (a.ReadBoolean())
						{
							segment = new ContourSegments();
							segment.Read(ref a);
						}
						segments.Add(segment);
					}
					// The grid is added even when it is empty or holds only nulls, so the number
					// of grids matches the written count.
					Grids.Add(segments);
				}

                count = a.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    DetailInfo detail = new DetailInfo();
                    if (detail.Read(ref a))
                    {
                        ExtraRecords.Add(detail);
                    }
                }
                count = a.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    List<ContourSegments> segments = new List<ContourSegments>();
                    innerCount = a.ReadInt32();
                    for (int j = 0; j < innerCount; j++)
                    {
                        ContourSegments segment = null;
                        if (a.ReadBoolean())
                        {
                            segment = new ContourSegments();
                            segment.Read(ref a);
                        }
                        segments.Add(segment);
                    }
                    ExtraGrids.Add(segments);
                }

				// A shape whose Read fails is left out of its inner list, but the inner list
				// itself is added on every pass, so the number of groups still equals the written
				// count.
				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					List<CurvedRebarShape> shapes = new List<CurvedRebarShape>();
					innerCount = a.ReadInt32();
					for (int j = 0; j < innerCount; j++)
					{
						CurvedRebarShape shape = new CurvedRebarShape();
						if (shape.Read(ref a))
						{
							shapes.Add(shape);
						}
					}
					Groups.Add(shapes);
				}

                count = a.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    List<CurvedRebarShape> shapes = new List<CurvedRebarShape>();
                    innerCount = a.ReadInt32();
                    for (int j = 0; j < innerCount; j++)
                    {
                        CurvedRebarShape shape = new CurvedRebarShape();
                        if (shape.Read(ref a))
                        {
                            shapes.Add(shape);
                        }
                    }
                    SecondaryGroups.Add(shapes);
                }

				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					List<CurvedRebarShape> shapes = new List<CurvedRebarShape>();
					innerCount = a.ReadInt32();
					for (int j = 0; j < innerCount; j++)
					{
						CurvedRebarShape shape = new CurvedRebarShape();
						if (shape.Read(ref a))
						{
							shapes.Add(shape);
						}
					}
					Rows.Add(shapes);
				}

                count = a.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    List<CurvedRebarShape> shapes = new List<CurvedRebarShape>();
                    innerCount = a.ReadInt32();
                    for (int j = 0; j < innerCount; j++)
                    {
                        CurvedRebarShape shape = new CurvedRebarShape();
                        if (shape.Read(ref a))
                        {
                            shapes.Add(shape);
                        }
                    }
                    Columns.Add(shapes);
                }

				// Singles are added only when Read succeeds, in the same way as Records.
				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					CurvedRebarShape shape = new CurvedRebarShape();
					if (shape.Read(ref a))
					{
						Singles.Add(shape);
					}
				}
			}

			/// <summary>
			/// Returns the enabled flag
			/// </summary>
			/// <returns>The enabled flag</returns>
			public bool GetEnabled()
			{
				return IsEnabled;
			}

			/// <summary>
			/// Sets the enabled flag
			/// </summary>
			/// <param name="a">The new value</param>
			public void SetEnabled(bool a)
			{
				IsEnabled = a;
			}

            /// <summary>
            /// Each getter returns the stored list object itself, so a caller that changes the list
            /// changes what Save2 will later write.
            /// </summary>
            public List<DetailInfo> GetRecords()
            {
                return Records;
            }

            public List<List<ContourSegments>> GetGrids()
            {
                return Grids;
            }

            public List<DetailInfo> GetExtraRecords()
            {
                return ExtraRecords;
            }

            public List<List<ContourSegments>> GetExtraGrids()
            {
                return ExtraGrids;
            }

            public List<List<CurvedRebarShape>> GetGroups()
            {
                return Groups;
            }

            public List<List<CurvedRebarShape>> GetSecondaryGroups()
            {
                return SecondaryGroups;
            }

            public List<List<CurvedRebarShape>> GetRows()
            {
                return Rows;
            }

            public List<List<CurvedRebarShape>> GetColumns()
            {
                return Columns;
            }

            public List<CurvedRebarShape> GetSingles()
            {
                return Singles;
            }
		}

		#endregion

		/// <summary>
		/// Contract for a model that can be set up with an integer, reset, and written to or read
		/// from a binary stream.
		/// </summary>
		public interface IBeamModel
		{
			/// <summary>
			/// Inits the
			/// </summary>
			void Setup(int someId);
			/// <summary>
			/// Refreshes
			/// </summary>
			void Reset();
			/// <summary>
			/// Saves the data.
			/// </summary>
			/// <param name="bw">The writer.</param>
			void Serialize(BinaryWriter bw);
			/// <summary>
			/// Reads the data.
			/// </summary>
			/// <param name="binRead">The reader.</param>
			void Deserialize(BinaryReader binRead);
		}

		public class DataHandler : IBeamModel
		{
			/// <summary>
			/// Epsilon
			/// </summary>
			private const double Epsilon = 0.00001d;
			private BeamDesignData owner;

			/// <summary>
			/// Constructor
			/// </summary>
			/// <param name="Data">The owning data.</param>
			public DataHandler(BeamDesignData Data)
			{
				// Setup runs before owner is assigned, so nothing in Setup can use the owning
				// data.
				Setup(1);
				owner = Data;
			}

			public void Setup(int a)
			{
			}


			/// <summary>
			/// Refreshes this instance.
			/// </summary>
			public void Reset()
			{
			}

			/// <summary>
			/// Saves the specified writer.
			/// </summary>
			/// <param name="a">The writer.</param>
			public void Serialize(BinaryWriter a)
			{
			}

			/// <summary>
			/// Reads the specified reader.
			/// </summary>
			/// <param name="a">The reader.</param>
			public void Deserialize(BinaryReader a)
			{
			}

			/// <summary>
			/// Implements the ==
			/// </summary>
			/// <param name="a">The a</param>
			/// <param name="b">The b</param>
			/// <returns>The result of the compare</returns>
			public static bool operator ==(DataHandler a, DataHandler b)
			{
                if (((object)a != null) && ((object)b != null))
                {
                }
                // The casts to object make these plain reference null tests; using == or != on
                // DataHandler here would call this operator again and recurse. The result is false
                // when exactly one side is null.
                if ((object)a != null && (object)b == null) return false;
                if ((object)b != null && (object)a == null) return false;
				return true;
			}

			/// <summary>
			/// Implements the !=
			/// </summary>
			/// <param name="a">The a</param>
			/// <param name="b">The b</param>
			/// <returns>The result of the compare</returns>
			public static bool operator !=(DataHandler a, DataHandler b)
			{
				// Defined as the negation of ==, so the two operators cannot disagree.
				return !(a == b);
			}
		}
	}
}

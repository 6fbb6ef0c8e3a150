/*
 * Keeps and checks the per-span rebar results of a beam design, and holds the containers that are
 * saved to binary streams. BeamResultSet works on parallel per-span arrays indexed by span.
 * ValidateSpan pulls each span value back into range from the owner's geometry and then recomputes
 * the depth with NetSpanValue. The TryParse methods read text of the form
 * "count*value+count*value", and FormatTerms writes that form. AnchorageData, DesignResults and
 * CrossSectionData each write and read their fields in a fixed order, so every read method must
 * mirror its write method field for field.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using REX.Common;
using BarItems;
using CoverTypes;
using CurvedShapes;
using DetailModels;
using RebarHooks;

namespace BeamDesign
{
	internal partial class BeamDesignData : REXData
	{
		public partial class BeamResultSet : IBeamModel
		{
			/// <summary>
			/// Counts spans by the length of BarNumbers, so a result set whose BarNumbers was never
			/// assigned reports 0 spans.
			/// </summary>
			public int SpanCount()
			{
				int num;
				if (this.BarNumbers == null)
				{
					num = 0;
				}
				else
				{
					num = this.BarNumbers.Length;
				}
				return num;
			}

			/// <summary>
			/// Support value reduced by the layout's allowances: three zones (TwoSided) subtract
			/// both Flanges and Pitch, two zones only Flanges, and other kinds nothing.
			/// </summary>
			public double NetSpanValue(int a)
			{
				double b = this.owner.GetSpanSupportValue(a);
				if (this.Kinds[a] == BarKinds.BarKind.TwoSided)
				{
					b -= Flanges[a];
					b -= Pitch[a];
				}
				else
				{
					if (this.Kinds[a] == BarKinds.BarKind.TwoZones)
					{
						b -= Flanges[a];
					}
				}
				return b;
			}

			public void ValidateSpan(int a)
			{
				// The span's support value sets the upper bound for the default spacing and is the
				// base for the Flanges and Pitch defaults below.
				double b = this.owner.GetSpanSupportValue(a);
				double minDimension = 0.0;
				double defaultSpacing = 0.0;
				double longestSpan = 0.0;
				double firstSupport = 0.0;
				double lastSupport = 0.0;
				BeamDesignData.BeamResultSet resultSet = this.owner.ResultSet;
				resultSet.ReadGeometryExtents(out minDimension, out longestSpan, out firstSupport, out lastSupport);
				// The default spacing is the longest span divided by 20, capped just under half
				// the support value. For example, a longest span of 6000 with b = 400 gives 300,
				// which exceeds 200, so the default becomes 200 * 0.9 = 180.
				defaultSpacing = longestSpan / 20.0;
				if (defaultSpacing > b / 2.0)
				{
					defaultSpacing = b / 2.0 * 0.9;
				}
				// Offsets is first raised to the hook length and then lowered to the span depth,
				// so if the depth is below the hook length, the depth wins.
				if (Offsets[a] < GetHookLength(a))
				{
					Offsets[a] = GetHookLength(a);
				}
				if (Offsets[a] > GetSpanDepth(a))
				{
					Offsets[a] = GetSpanDepth(a);
				}
				if (BottomCoords[a] < GetBendRadius(a))
				{
					BottomCoords[a] = GetBendRadius(a);
				}
				if (BottomCoords[a] > GetSpanWidth(a))
				{
					BottomCoords[a] = GetSpanWidth(a);
				}
				// Each of the following values is replaced by a default when it falls outside its
				// range, instead of being clamped to the nearer bound.
				if (Ratios[a] < GetMaxSpacing(a) || Ratios[a] > GetTopCover(a))
				{
					Ratios[a] = defaultSpacing / 2.0;
				}
				if (PrimaryArea[a] < GetMinSpacing(a) || PrimaryArea[a] > GetLeftCover(a))
				{
					PrimaryArea[a] = defaultSpacing;
				}
				if (ExtraArea[a] < GetMinPitch(a) || ExtraArea[a] > GetBottomCover(a))
				{
					ExtraArea[a] = defaultSpacing / 2.0;
				}
				// The Flanges and Pitch defaults use Offsets and BottomCoords after the clamping
				// above, so those two clamps must run first.
				if (Flanges[a] < GetMinAnchorLength(a) || Flanges[a] > GetRightCover(a))
				{
					Flanges[a] = (b - Offsets[a]) / 4.0;
				}
				if (Pitch[a] < GetMinOffset(a) || Pitch[a] > GetSideCover(a))
				{
					Pitch[a] = (b - BottomCoords[a]) / 4.0;
				}
				// Depths is recomputed only after Flanges and Pitch are settled, because
				// NetSpanValue subtracts them for TwoZones and TwoSided spans.
				Depths[a] = this.NetSpanValue(a);
				// Any kind other than the four supported ones is forced to Plain.
				if (Kinds[a] != BarKinds.BarKind.TwoSided && Kinds[a] != BarKinds.BarKind.TwoZones && Kinds[a] != BarKinds.BarKind.Plain && Kinds[a] != BarKinds.BarKind.Custom)
				{
					Kinds[a] = BarKinds.BarKind.Plain;
				}
			}

			/// <summary>
			/// Returns the smaller of GeomBBeam and GeomHBeam, the longest span length, and the
			/// first and last support positions. Each value stays 0 when the geometry has no spans
			/// or no supports.
			/// </summary>
			private void ReadGeometryExtents(out double a, out double b, out double c, out double d)
			{
				a = 0.0;
				b = 0.0;
				c = 0.0;
				d = 0.0;
				double geomBBeam = this.owner.SpanGeometry.GeomBBeam;
				double geomHBeam = this.owner.SpanGeometry.GeomHBeam;
				// When the two dimensions are equal, both branches run and assign the same value.
				if (geomBBeam <= geomHBeam)
				{
					a = geomBBeam;
				}
				if (geomBBeam >= geomHBeam)
				{
					a = geomHBeam;
				}
				if (this.owner.SpanGeometry.GeomNumberSpan > 0)
				{
					b = this.owner.GetSpanLength(0);
					for (int i = 1; i < this.owner.SpanGeometry.GeomNumberSpan; i++)
					{
						if (b < this.owner.GetSpanLength(i))
						{
							b = this.owner.GetSpanLength(i);
						}
					}
				}
				if (this.owner.SpanGeometry.GeomNumberSupp > 0)
				{
					c = this.owner.GetSupportPosition(0);
					d = this.owner.GetSupportPosition(this.owner.SpanGeometry.GeomNumberSupp - 1);
				}
			}

			/// <summary>
			/// Gives seven segment lengths derived from the span's support value. Plain and
			/// TwoSided spans use halves; every other kind uses 0.8 for b, c and e. With num = 400
			/// and DefaultUnitFactor = 10, Plain gives b = e = h = 180, c = d = 200 and i = l =
			/// 100; other kinds give b = e = 310, c = 320, d = 200 and h = 180.
			/// </summary>
			private void GetSegmentLengths(int a, out double b, out double c, out double d, out double e, out double h, out double i, out double l)
			{
				double num = this.owner.GetSpanSupportValue(a);
				switch (this.Kinds[a])
				{
					case BarKinds.BarKind.Plain:
					case BarKinds.BarKind.TwoSided:
					{
						b = num * 0.5 - 2.0 * this.owner.DefaultUnitFactor;
						c = num * 0.5;
						d = num * 0.5;
						e = num * 0.5 - 2.0 * this.owner.DefaultUnitFactor;
						h = num * 0.5 - 2.0 * this.owner.DefaultUnitFactor;
						i = num / 4.0;
						l = num / 4.0;
						break;
					}
					default:
					{
						b = num * 0.8 - 2.0 * this.owner.DefaultUnitFactor;
						c = num * 0.8;
						d = num * 0.5;
						e = num * 0.8 - 2.0 * this.owner.DefaultUnitFactor;
						h = num * 0.5 - 2.0 * this.owner.DefaultUnitFactor;
						i = num / 4.0;
						l = num / 4.0;
						break;
					}
				}
			}

			/// <summary>
			/// These are the term and factor separators that FormatTerms writes and the TryParse
			/// methods split on.
			/// </summary>
			public string PlusSymbol()
			{
				return "+";
			}

			public string TimesSymbol()
			{
				return "*";
			}

			/// <summary>
			/// Joins the pairs as count*value, separated by "+". For example, [2, 3] with [12.5, 8]
			/// gives "2*12.5+3*8". Empty lists or lists of different lengths give "". Values are
			/// formatted in the current culture, and the parsers convert the separator back through
			/// NormalizeDecimal.
			/// </summary>
			public string FormatTerms(List<int> a, List<double> b)
			{
				string result = "";
				if (a.Count > 0 && b.Count == a.Count)
				{
					int i = 0;
					while (i < a.Count)
					{
						string term = "";
						term = a[i].ToString();
						term += "*";
						term += b[i].ToString();
						if (i != a.Count - 1)
						{
							term += "+";
						}
						result += term;
						i++;
					}
				}
				return result;
			}

			/// <summary>
			/// Splits on each "+" and then on the first "*". For example, "2*12.5+3*8" gives b =
			/// [2, 3], c = [12.5, 8] and returns true. Pieces that fail to parse are stored as 0
			/// rather than failing. The result is true only when the last term contains "*" with a
			/// count in front of it.
			/// </summary>
			public bool TryParseTerms(string a, out List<int> b, out List<double> c)
			{
				b = new List<int>();
				c = new List<double>();
				bool result;
				if (string.IsNullOrEmpty(a))
				{
					result = false;
				}
				else
				{
					string rest = a.Trim();
					if (rest.Length == 0)
					{
						result = false;
					}
					else
					{
						int starIndex = 0;
						while (rest.Contains("+"))
						{
							int plusIndex = rest.IndexOf("+");
							string piece;
							// A leading "+" (index 0) or a term without "*" is skipped without
							// adding anything, and parsing continues with the text after the "+".
							if (plusIndex > 0)
							{
								string term = rest.Substring(0, plusIndex);
								if (term.Contains("*"))
								{
									starIndex = term.IndexOf("*");
									// A term that starts with "*" has no count and makes the whole
									// parse fail, even if earlier terms were already added.
									if (starIndex > 0)
									{
										piece = term.Substring(0, starIndex);
										int count = 0;
										if (int.TryParse(piece, out count))
										{
											b.Add(count);
										}
										else
										{
											b.Add(0);
										}
									}
									else
									{
										result = false;
										return result;
									}
									// starIndex is an index into the shorter term, so this test against
									// the whole remaining text always passes; an empty value after
									// '*' does not fail, it parses to 0.
									if (starIndex < rest.Length)
									{
										piece = this.NormalizeDecimal(term.Substring(starIndex + 1));
										double number = 0.0;
										if (double.TryParse(piece, out number))
										{
											c.Add(number);
										}
										else
										{
											c.Add(0.0);
										}
									}
									else
									{
										result = false;
										return result;
									}
								}
							}
							rest = rest.Substring(plusIndex + 1);
						}
						// After the loop, rest holds the final term, which must contain "*".
						// Otherwise the result is false, although earlier terms stay in the lists.
						if (rest.Contains("*"))
						{
							starIndex = rest.IndexOf("*");
							string piece;
							if (starIndex > 0)
							{
								piece = rest.Substring(0, starIndex);
								int count = 0;
								if (int.TryParse(piece, out count))
								{
									b.Add(count);
								}
								else
								{
									b.Add(0);
								}
							}
							else
							{
								result = false;
								return result;
							}
							if (starIndex < rest.Length)
							{
								piece = this.NormalizeDecimal(rest.Substring(starIndex + 1));
								double number = 0.0;
								if (double.TryParse(piece, out number))
								{
									c.Add(number);
								}
								else
								{
									c.Add(0.0);
								}
								result = true;
							}
							else
							{
								result = false;
							}
						}
						else
						{
							result = false;
						}
					}
				}
				return result;
			}

			/// <summary>
			/// Parses like TryParseTerms and also returns in d the sum of count times value. For
			/// example, "2*12.5+3*8" gives d = 2 * 12.5 + 3 * 8 = 49.
			/// </summary>
			public bool TryParseWeightedTerms(string a, out List<int> b, out List<double> c, out double d)
			{
				b = new List<int>();
				c = new List<double>();
				d = 0.0;
				bool result;
				if (string.IsNullOrEmpty(a))
				{
					result = false;
				}
				else
				{
					string rest = a.Trim();
					if (rest.Length == 0)
					{
						result = false;
					}
					else
					{
						int starIndex = 0;
						while (rest.Contains("+"))
						{
							int plusIndex = rest.IndexOf("+");
							string piece;
							if (plusIndex > 0)
							{
								string term = rest.Substring(0, plusIndex);
								if (term.Contains("*"))
								{
									starIndex = term.IndexOf("*");
									if (starIndex > 0)
									{
										piece = term.Substring(0, starIndex);
										int count = 0;
										if (int.TryParse(piece, out count))
										{
											b.Add(count);
										}
										else
										{
											b.Add(0);
										}
									}
									else
									{
										result = false;
										return result;
									}
									if (starIndex < rest.Length)
									{
										piece = this.NormalizeDecimal(term.Substring(starIndex + 1));
										double number = 0.0;
										if (double.TryParse(piece, out number))
										{
											c.Add(number);
										}
										else
										{
											c.Add(0.0);
										}
										// number stays 0 when the value fails to parse, so that term
										// adds nothing to d. An unparsable count was stored as 0
										// and also adds nothing.
										d += number * (double)b[b.Count - 1];
									}
									else
									{
										result = false;
										return result;
									}
								}
							}
							rest = rest.Substring(plusIndex + 1);
						}
						if (rest.Contains("*"))
						{
							starIndex = rest.IndexOf("*");
							string piece;
							if (starIndex > 0)
							{
								piece = rest.Substring(0, starIndex);
								int count = 0;
								if (int.TryParse(piece, out count))
								{
									b.Add(count);
								}
								else
								{
									b.Add(0);
								}
							}
							else
							{
								result = false;
								return result;
							}
							if (starIndex < rest.Length)
							{
								piece = this.NormalizeDecimal(rest.Substring(starIndex + 1));
								double number = 0.0;
								if (double.TryParse(piece, out number))
								{
									c.Add(number);
								}
								else
								{
									c.Add(0.0);
								}
								d += number * (double)b[b.Count - 1];
								result = true;
							}
							else
							{
								result = false;
							}
						}
						else
						{
							result = false;
						}
					}
				}
				return result;
			}

			/// <summary>
			/// Parses like TryParseTerms but keeps each value as text after separator
			/// normalization, which suits labels that are not numbers.
			/// </summary>
			public bool TryParseLabelTerms(string a, out List<int> b, out List<string> c)
			{
				b = new List<int>();
				c = new List<string>();
				bool result;
				if (string.IsNullOrEmpty(a))
				{
					result = false;
				}
				else
				{
					string rest = a.Trim();
					if (rest.Length == 0)
					{
						result = false;
					}
					else
					{
						int starIndex = 0;
						while (rest.Contains("+"))
						{
							int plusIndex = rest.IndexOf("+");
							string piece;
							if (plusIndex > 0)
							{
								string term = rest.Substring(0, plusIndex);
								if (term.Contains("*"))
								{
									starIndex = term.IndexOf("*");
									if (starIndex > 0)
									{
										piece = term.Substring(0, starIndex);
										int count = 0;
										if (int.TryParse(piece, out count))
										{
											b.Add(count);
										}
										else
										{
											b.Add(0);
										}
									}
									else
									{
										result = false;
										return result;
									}
									// Inside the loop, a term must have at least one character
									// after "*", or the parse fails. The final term is only
									// checked against rest.Length, so "2*" at the end adds an
									// empty label.
									if (starIndex < term.Length - 1)
									{
										piece = this.NormalizeDecimal(term.Substring(starIndex + 1));
										c.Add(piece);
									}
									else
									{
										result = false;
										return result;
									}
								}
							}
							rest = rest.Substring(plusIndex + 1);
						}
						if (rest.Contains("*"))
						{
							starIndex = rest.IndexOf("*");
							string piece;
							if (starIndex > 0)
							{
								piece = rest.Substring(0, starIndex);
								int count = 0;
								if (int.TryParse(piece, out count))
								{
									b.Add(count);
								}
								else
								{
									b.Add(0);
								}
							}
							else
							{
								result = false;
								return result;
							}
							if (starIndex < rest.Length)
							{
								piece = this.NormalizeDecimal(rest.Substring(starIndex + 1));
								c.Add(piece);
								result = true;
							}
							else
							{
								result = false;
							}
						}
						else
						{
							result = false;
						}
					}
				}
				return result;
			}

			/// <summary>
			/// Formats 2.5 in the current culture and takes the character at index 1, which is the
			/// culture's decimal separator.
			/// </summary>
			private string DecimalSeparator()
			{
				double sample = 2.5;
				string formatted = sample.ToString();
				return formatted.Substring(1, 1);
			}

			/// <summary>
			/// Converts both "." and "," to the current separator, so "12,5" and "12.5" parse
			/// alike. Any grouping separators are converted too.
			/// </summary>
			private string NormalizeDecimal(string a)
			{
				string result;
				if (this.DecimalSeparator() == ".")
				{
					result = a.Replace(",", ".");
				}
				else
				{
					result = a.Replace(".", ",");
				}
				return result;
			}
		}

		/// <summary>
		/// Holds an on/off switch and four lists that are saved together in a fixed order.
		/// </summary>
		public class AnchorageData
		{
			protected bool Enabled;

			protected List<DetailInfo> Nodes;

			protected List<ExportItems.ContourSegments> Elements;

			protected List<CurvedRebarShape> Loads;

			protected List<ExportItems.ContourSegments> Supports;

			public AnchorageData()
			{
				this.InitializeLists();
			}

			/// <summary>
			/// Replaces all four lists with new empty ones. ReadData calls it first, so reading
			/// discards the current contents.
			/// </summary>
			public virtual void InitializeLists()
			{
				this.Nodes = new List<DetailInfo>();
				this.Elements = new List<ExportItems.ContourSegments>();
				this.Loads = new List<CurvedRebarShape>();
				this.Supports = new List<ExportItems.ContourSegments>();
			}

			/// <summary>
			/// Stream layout: Enabled, then for each list in the order Nodes, Elements, Loads,
			/// Supports, a count followed by that many items.
			/// </summary>
			public void WriteData(BinaryWriter a)
			{
				a.Write(this.Enabled);
				a.Write(this.Nodes.Count);
				foreach (DetailInfo current in this.Nodes)
				{
					current.Write(ref a);
				}
				a.Write(this.Elements.Count);
				foreach (ExportItems.ContourSegments current2 in this.Elements)
				{
					current2.Write(ref a);
				}
				a.Write(this.Loads.Count);
				foreach (CurvedRebarShape current3 in this.Loads)
				{
					current3.Write(ref a);
				}
				a.Write(this.Supports.Count);
				foreach (ExportItems.ContourSegments current4 in this.Supports)
				{
					current4.Write(ref a);
				}
			}

			/// <summary>
			/// Each item is read even when its Read returns false, so the stream stays aligned with
			/// the count, but that item is left out of the list.
			/// </summary>
			public void ReadData(BinaryReader a)
			{
				this.InitializeLists();
				this.Enabled = a.ReadBoolean();
				int num = a.ReadInt32();
				for (int i = 0; i < num; i++)
				{
					DetailInfo detailInfo = new DetailInfo();
					if (detailInfo.Read(ref a))
					{
						this.Nodes.Add(detailInfo);
					}
				}
				num = a.ReadInt32();
				for (int j = 0; j < num; j++)
				{
					ExportItems.ContourSegments element = new ExportItems.ContourSegments();
					if (element.Read(ref a))
					{
						this.Elements.Add(element);
					}
				}
				num = a.ReadInt32();
				for (int k = 0; k < num; k++)
				{
					CurvedRebarShape shape = new CurvedRebarShape();
					if (shape.Read(ref a))
					{
						this.Loads.Add(shape);
					}
				}
				num = a.ReadInt32();
				for (int l = 0; l < num; l++)
				{
					ExportItems.ContourSegments support = new ExportItems.ContourSegments();
					if (support.Read(ref a))
					{
						this.Supports.Add(support);
					}
				}
			}

			public bool IsEnabled()
			{
				return this.Enabled;
			}

			public void SetEnabled(bool a)
			{
				this.Enabled = a;
			}

			/// <summary>
			/// These getters return the internal lists themselves, so callers' changes affect the
			/// stored data directly.
			/// </summary>
			public List<DetailInfo> GetNodes()
			{
				return this.Nodes;
			}

			public List<ExportItems.ContourSegments> GetElements()
			{
				return this.Elements;
			}

			public List<CurvedRebarShape> GetLoads()
			{
				return this.Loads;
			}

			public List<ExportItems.ContourSegments> GetSupports()
			{
				return this.Supports;
			}
		}

		/// <summary>
		/// A DesignResults that can be filled from another instance through its public accessors.
		/// </summary>
		public class ModelSnapshot : DesignResults
		{
			public ModelSnapshot()
			{
				this.InitializeCollections();
			}

			public override void InitializeCollections()
			{
				base.InitializeCollections();
			}

			/// <summary>
			/// Clears this instance and appends the source's ids, sections, connections, joints and
			/// flag in order. GetSection, GetConnection and GetJoint return the stored objects, so
			/// both instances share the same item objects.
			/// </summary>
			public void CopyFrom(DesignResults a)
			{
				this.InitializeCollections();
				for (int i = 0; i < a.SpanIdCount(); i++)
				{
					this.AddSpanId(a.GetSpanId(i));
				}
				for (int j = 0; j < a.SupportIdCount(); j++)
				{
					this.AddSupportId(a.GetSupportId(j));
				}
				for (int k = 0; k < a.SectionCount(); k++)
				{
					this.AddSection(a.GetSection(k));
				}
				for (int l = 0; l < a.ConnectionCount(); l++)
				{
					this.AddConnection(a.GetConnection(l));
				}
				for (int m = 0; m < a.JointCount(); m++)
				{
					this.AddJoint(a.GetJoint(m));
				}
				this.IsFlagged = a.IsFlagged;
			}
		}

		/// <summary>
		/// Keeps bar sections, hook connections, cover joints, span and support id lists, and a
		/// flag. Only the ids and the flag are written to a stream.
		/// </summary>
		public class DesignResults
		{
			public bool IsFlagged;
			private List<BarItem> Sections;
			private List<HookItem> Connections;
			private List<CoverTypeInfo> Joints;
			private List<int> SpanIds;
			private List<int> SupportIds;

			public DesignResults()
			{
				this.InitializeCollections();
			}

			/// <summary>
			/// Also resets IsFlagged to false, so CopyFrom must copy the flag after this reset.
			/// </summary>
			public virtual void InitializeCollections()
			{
				this.Sections = new List<BarItem>();
				this.Connections = new List<HookItem>();
				this.Joints = new List<CoverTypeInfo>();
				this.SpanIds = new List<int>();
				this.SupportIds = new List<int>();
				this.IsFlagged = false;
			}

			/// <summary>
			/// Writes the span ids, then the support ids (each as a count followed by its values),
			/// then IsFlagged. Sections, connections and joints are not written.
			/// </summary>
			public void WriteTo(BinaryWriter a)
			{
				a.Write(this.SpanIds.Count);
				for (int i = 0; i < this.SpanIds.Count; i++)
				{
					a.Write(this.SpanIds[i]);
				}
				a.Write(this.SupportIds.Count);
				for (int j = 0; j < this.SupportIds.Count; j++)
				{
					a.Write(this.SupportIds[j]);
				}
				a.Write(this.IsFlagged);
			}

			/// <summary>
			/// Appends to the existing lists without clearing them. Support ids are read only when
			/// FileVersion is at least 20, and the flag only when it is at least 7. Older streams
			/// therefore leave those fields at their current values.
			/// </summary>
			public void ReadFrom(BinaryReader a)
			{
				int num = a.ReadInt32();
				for (int i = 0; i < num; i++)
				{
					this.SpanIds.Add(a.ReadInt32());
				}
				if (BeamDesignData.FileVersion >= 20.0)
				{
					int num2 = a.ReadInt32();
					for (int j = 0; j < num2; j++)
					{
						this.SupportIds.Add(a.ReadInt32());
					}
				}
				if (BeamDesignData.FileVersion >= 7.0)
				{
					this.IsFlagged = a.ReadBoolean();
				}
			}

			public void AddSection(BarItem a)
			{
				this.Sections.Add(a);
			}

			public void AddConnection(HookItem a)
			{
				this.Connections.Add(a);
			}

			public void AddJoint(CoverTypeInfo a)
			{
				this.Joints.Add(a);
			}

			public void AddSpanId(int a)
			{
				this.SpanIds.Add(a);
			}

			public void AddSupportId(int a)
			{
				this.SupportIds.Add(a);
			}

			public void ClearSections()
			{
				this.Sections.Clear();
			}

			public void ClearConnections()
			{
				this.Connections.Clear();
			}

			public void ClearJoints()
			{
				this.Joints.Clear();
			}

			public void ClearSpanIds()
			{
				this.SpanIds.Clear();
			}

			public void ClearSupportIds()
			{
				this.SupportIds.Clear();
			}

			public ReadOnlyCollection<BarItem> GetSections()
			{
				return new ReadOnlyCollection<BarItem>(this.Sections);
			}

			public ReadOnlyCollection<HookItem> GetConnections()
			{
				return new ReadOnlyCollection<HookItem>(this.Connections);
			}

			/// <summary>
			/// Picks connections whose angle lies between pi/2 and pi inclusive, with a tolerance
			/// of 1e-5 at each end. When none match, it returns all connections instead of an empty
			/// list.
			/// </summary>
			public ReadOnlyCollection<HookItem> GetVerticalConnections()
			{
				List<HookItem> list = new List<HookItem>();
				double minAngle = System.Math.PI / 2.0;
				double maxAngle = System.Math.PI;
				foreach (HookItem current in this.Connections)
				{
					double angle = current.GetAngle();
					if (minAngle < angle && angle < maxAngle || System.Math.Abs(minAngle - angle) < 0.00001 || System.Math.Abs(maxAngle - angle) < 0.00001)
					{
						list.Add(current);
					}
				}
				ReadOnlyCollection<HookItem> result;
				if (list.Count != 0)
				{
					result = new ReadOnlyCollection<HookItem>(list);
				}
				else
				{
					result = this.GetConnections();
				}
				return result;
			}

			public ReadOnlyCollection<CoverTypeInfo> GetJoints()
			{
				return new ReadOnlyCollection<CoverTypeInfo>(this.Joints);
			}

			/// <summary>
			/// An out-of-range index yields a new default BarItem rather than an exception. That
			/// object is not stored, so changes to it are lost.
			/// </summary>
			public BarItem GetSection(int a)
			{
				BarItem result;
				if (a >= 0 && a < this.Sections.Count)
				{
					result = this.Sections[a];
				}
				else
				{
					result = new BarItem();
				}
				return result;
			}

			/// <summary>
			/// Matches with the == operator, and returns -1 when nothing matches.
			/// </summary>
			public int IndexOfSection(BarItem a)
			{
				for (int i = 0; i < this.Sections.Count; i++)
				{
					if (this.Sections[i] == a)
					{
						return i;
					}
				}
				return -1;
			}

			public HookItem GetConnection(int a)
			{
				HookItem result;
				if (a >= 0 && a < this.Connections.Count)
				{
					result = this.Connections[a];
				}
				else
				{
					result = new HookItem();
				}
				return result;
			}

			public int IndexOfConnection(HookItem a)
			{
				for (int i = 0; i < this.Connections.Count; i++)
				{
					if (this.Connections[i] == a)
					{
						return i;
					}
				}
				return -1;
			}

			public CoverTypeInfo GetJoint(int a)
			{
				CoverTypeInfo result;
				if (a >= 0 && a < this.Joints.Count)
				{
					result = this.Joints[a];
				}
				else
				{
					result = new CoverTypeInfo();
				}
				return result;
			}

			public int IndexOfJoint(CoverTypeInfo a)
			{
				for (int i = 0; i < this.Joints.Count; i++)
				{
					if (this.Joints[i] == a)
					{
						return i;
					}
				}
				return -1;
			}

			/// <summary>
			/// An out-of-range index returns 0, which cannot be told apart from a stored id of 0.
			/// </summary>
			public int GetSpanId(int a)
			{
				int result;
				if (a >= 0 && a < this.SpanIds.Count)
				{
					result = this.SpanIds[a];
				}
				else
				{
					result = 0;
				}
				return result;
			}

			public int GetSupportId(int a)
			{
				int result;
				if (a >= 0 && a < this.SupportIds.Count)
				{
					result = this.SupportIds[a];
				}
				else
				{
					result = 0;
				}
				return result;
			}

			public int SectionCount()
			{
				return this.Sections.Count;
			}

			public int ConnectionCount()
			{
				return this.Connections.Count;
			}

			public int JointCount()
			{
				return this.Joints.Count;
			}

			public int SpanIdCount()
			{
				return this.SpanIds.Count;
			}

			public int SupportIdCount()
			{
				return this.SupportIds.Count;
			}
		}

		/// <summary>
		/// Keeps a flat array of flags, three per span, all set to true by default, together with
		/// the owning BeamDesignData.
		/// </summary>
		public class CrossSectionData : IBeamModel
		{
			private BeamDesignData model;

			public bool[] SpanFlags;

			public CrossSectionData(BeamDesignData Data)
			{
				// Setup(1) gives a new instance three flags before the model reference is stored.
				this.Setup(1);
				this.model = Data;
			}

			/// <summary>
			/// After this, SpanFlags is null, and Serialize dereferences it, so Setup or Reset must
			/// run before the data is written.
			/// </summary>
			public void ClearFlags()
			{
				this.SpanFlags = null;
			}

			/// <summary>
			/// Allocates 3 * a flags, all true. For example, a = 4 spans gives 12 flags.
			/// </summary>
			public void Setup(int a)
			{
				this.SpanFlags = new bool[3 * a];
				for (int i = 0; i < this.SpanFlags.Length; i++)
				{
					this.SpanFlags[i] = true;
				}
			}

			public void Reset()
			{
				this.Setup(1);
			}

			/// <summary>
			/// Writes the array length and then each flag. Deserialize sizes the array from that
			/// stored length and does not use the span count.
			/// </summary>
			public void Serialize(BinaryWriter a)
			{
				a.Write(this.SpanFlags.Length);
				for (int i = 0; i < this.SpanFlags.Length; i++)
				{
					a.Write(this.SpanFlags[i]);
				}
			}

			public void Deserialize(BinaryReader a)
			{
				int num = a.ReadInt32();
				this.SpanFlags = new bool[num];
				for (int i = 0; i < num; i++)
				{
					this.SpanFlags[i] = a.ReadBoolean();
				}
			}

			/// <summary>
			/// Returns false only when exactly one side is null. Any two non-null instances compare
			/// equal whatever their flags are, and two nulls are also equal.
			/// </summary>
			public static bool operator ==(CrossSectionData a, CrossSectionData b)
			{
				bool result;
				if ((object)a != null && (object)b == null)
				{
					result = false;
				}
				else
				{
					if ((object)b != null && (object)a == null)
					{
						result = false;
					}
					else
					{
						result = true;
					}
				}
				return result;
			}

			/// <summary>
			/// Defined as the negation of == so the two operators always agree.
			/// </summary>
			public static bool operator !=(CrossSectionData a, CrossSectionData b)
			{
				bool result;
				if (a == b)
				{
					result = false;
				}
				else
				{
					result = true;
				}
				return result;
			}

		}

		public class CalculationCache
		{
			public List<Descriptor> Entries = new List<Descriptor>();
		}

	}
}

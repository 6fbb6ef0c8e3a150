/*
 * Groups Revit structural elements around a host element and answers queries about them through a
 * level filter. Callers add groups as parallel lists of elements and kinds, set a LevelFlags
 * filter, and then address groups by their position among the active groups: those with at least
 * one kind that passes the filter. Each public query turns that active position into a list
 * position, then asks the nested ElementGroup for its filtered kind, side flags, elements,
 * sections or width. The filter is shared state, so changing it changes which groups are active
 * and which group an index refers to.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Common;
using App.Levels;
using App.Modes;
using App.Features;

namespace Analyses
{
	internal class ElementSectionSet
	{
		/// <summary>
		/// Filter applied by every query. Until SetSectionFilter is called it holds the enum's
		/// default value.
		/// </summary>
		protected LevelFlags sectionFilter;
		/// <summary>
		/// Reference element whose line and base section anchor the width calculation in
		/// GetGroupWidth.
		/// </summary>
		protected REX.Common.Revit.Geometry.REXElement hostElement;
		/// <summary>
		/// Groups in the order they were added. Active indexes count over this list, skipping
		/// inactive groups.
		/// </summary>
		private List<ElementGroup> groups;

		/// <summary>
		/// Groups start empty and the filter is not set here.
		/// </summary>
		public ElementSectionSet(REX.Common.Revit.Geometry.REXElement Object)
		{
			this.hostElement = Object;
			this.groups = new List<ElementGroup>();
		}

		public LevelFlags GetSectionFilter()
		{
			return this.sectionFilter;
		}

		/// <summary>
		/// Changing the filter can shift which stored group an active index maps to, so indexes
		/// obtained earlier should not be reused after this call.
		/// </summary>
		public void SetSectionFilter(LevelFlags filter)
		{
			this.sectionFilter = filter;
		}

		public void ClearGroups()
		{
			this.groups.Clear();
		}

		/// <summary>
		/// Stores the two lists themselves, not copies, so later changes by the caller show up in
		/// the group. When the counts differ it returns false and adds nothing, which keeps
		/// elements[i] paired with kinds[i] for the group's index loops.
		/// </summary>
		public bool AddGroup(List<REX.Common.Revit.Geometry.REXElement> elements, List<Features2> kinds)
		{
			if (elements.Count == kinds.Count)
			{
				ElementSectionSet.ElementGroup group = new ElementSectionSet.ElementGroup();
				group.kinds = kinds;
				group.elements = elements;
				this.groups.Add(group);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Takes a raw list position, not an active index. An out-of-range position gives false.
		/// </summary>
		public virtual bool IsGroupActive(int index)
		{
			return this.IsValidIndex(index) && this.groups[index].HasKind(this.sectionFilter);
		}

		public int GetGroupCount()
		{
			return this.groups.Count;
		}

		/// <summary>
		/// Scans all groups on each call. Every active-index query reaches it through
		/// IsValidActiveIndex.
		/// </summary>
		public int GetActiveGroupCount()
		{
			int count = 0;
			int i = 0;
			while (i < this.groups.Count)
			{
				if (this.IsGroupActive(i))
				{
					count++;
				}
				i++;
			}
			return count;
		}

		/// <summary>
		/// Returns Features2.None for an index outside the active range.
		/// </summary>
		public Features2 GetGroupKind(int index)
		{
			if (this.IsValidActiveIndex(index))
			{
				int groupIndex = this.GetGroupIndex(index);
				if (groupIndex >= 0)
				{
					return this.groups[groupIndex].GetFilteredKind(this.sectionFilter);
				}
			}
			return Features2.None;
		}

		/// <summary>
		/// Returns ModeFlags.None for an invalid index. Otherwise it returns the group's side flags
		/// restricted to the current filter.
		/// </summary>
		public ModeFlags GetGroupSide(int index)
		{
			if (this.IsValidActiveIndex(index))
			{
				int groupIndex = this.GetGroupIndex(index);
				if (groupIndex >= 0)
				{
					return this.groups[groupIndex].GetFilteredSidePosition(this.sectionFilter);
				}
			}
			return ModeFlags.None;
		}

		/// <summary>
		/// An invalid index yields an empty list, so the result is false.
		/// </summary>
		public bool HasMultipleElements(int index)
		{
			List<REX.Common.Revit.Geometry.REXElement> list = this.GetElements(index);
			return list.Count > 1;
		}

		/// <summary>
		/// Returns null when the index is invalid or the filtered list is empty.
		/// </summary>
		public REX.Common.Revit.Geometry.REXElement GetFirstElement(int index)
		{
			if (this.IsValidActiveIndex(index))
			{
				List<REX.Common.Revit.Geometry.REXElement> list = this.GetElements(index);
				if (list.Count != 0)
				{
					return list[0];
				}
			}
			return null;
		}

		/// <summary>
		/// Reads the chosen cut from the first filtered element only. A default ParamSection comes
		/// back when the index is invalid, when the cut matches none of the four cases, or when
		/// that element's section is null. Null is returned only when no first element is found.
		/// </summary>
		public REX.Common.Revit.Geometry.ParamSection GetSection(int index, REX.Common.Revit.Geometry.REXSectionTypeCut cut)
		{
			REX.Common.Revit.Geometry.ParamSection result = new REX.Common.Revit.Geometry.ParamSection();
			if (this.IsValidActiveIndex(index))
			{
				int groupIndex = this.GetGroupIndex(index);
				if (groupIndex >= 0)
				{
					REX.Common.Revit.Geometry.REXElement element = this.GetFirstElement(index);
					if (element != null)
					{
						if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Base)
						{
							if (element.sectionBase != null)
							{
								return element.sectionBase;
							}
						}
						else if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Top)
						{
							if (element.sectionTop != null)
							{
								return element.sectionTop;
							}
						}
						else if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Long)
						{
							if (element.sectionLong != null)
							{
								return element.sectionLong;
							}
						}
						else if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Width && element.sectionWidth != null)
						{
							return element.sectionWidth;
						}
					}
					else
					{
						result = null;
					}
				}
			}
			return result;
		}

		public List<REX.Common.Revit.Geometry.REXElement> GetElements(int index)
		{
			if (this.IsValidActiveIndex(index))
			{
				int groupIndex = this.GetGroupIndex(index);
				if (groupIndex >= 0)
				{
					return this.groups[groupIndex].FilterElements(this.sectionFilter);
				}
			}
			return new List<REX.Common.Revit.Geometry.REXElement>();
		}

		/// <summary>
		/// Gathers the chosen cut from every filtered element of the group and skips elements whose
		/// section is null. The list can therefore be shorter than GetElements for the same index.
		/// </summary>
		public List<REX.Common.Revit.Geometry.ParamSection> GetSections(int index, REX.Common.Revit.Geometry.REXSectionTypeCut cut)
		{
			List<REX.Common.Revit.Geometry.ParamSection> list = new List<REX.Common.Revit.Geometry.ParamSection>();
			if (this.IsValidActiveIndex(index))
			{
				int groupIndex = this.GetGroupIndex(index);
				if (groupIndex >= 0)
				{
					List<REX.Common.Revit.Geometry.REXElement> elements = this.groups[groupIndex].FilterElements(this.sectionFilter);
					for (int i = 0; i < elements.Count; i++)
					{
						if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Base)
						{
							if (elements[i].sectionBase != null)
							{
								list.Add(elements[i].sectionBase);
							}
						}
						else if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Top)
						{
							if (elements[i].sectionTop != null)
							{
								list.Add(elements[i].sectionTop);
							}
						}
						else if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Long)
						{
							if (elements[i].sectionLong != null)
							{
								list.Add(elements[i].sectionLong);
							}
						}
						else if (cut == REX.Common.Revit.Geometry.REXSectionTypeCut.Width && elements[i].sectionWidth != null)
						{
							list.Add(elements[i].sectionWidth);
						}
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Widest crossing of the group's filtered elements against the host, or 0.0 for an invalid
		/// index.
		/// </summary>
		public double GetGroupWidth(int index)
		{
			if (this.IsValidActiveIndex(index))
			{
				int groupIndex = this.GetGroupIndex(index);
				if (groupIndex >= 0)
				{
					return this.groups[groupIndex].GetWidthFor(this.hostElement, this.sectionFilter);
				}
			}
			return 0.0;
		}

		/// <summary>
		/// Walks the groups counting active ones: found becomes 0 at the first active group, 1 at
		/// the second, and so on. The list position is returned when found equals activeIndex.
		/// Example: with groups [active, inactive, active], activeIndex 1 returns 2. Callers check
		/// IsValidActiveIndex first, so a match is found inside the loop.
		/// </summary>
		private int GetGroupIndex(int activeIndex)
		{
			int found = -1;
			for (int i = 0; i < this.groups.Count; i++)
			{
				if (this.IsGroupActive(i))
				{
					found++;
				}
				if (activeIndex == found)
				{
					return i;
				}
			}
			return found;
		}

		private bool IsValidActiveIndex(int index)
		{
			return index >= 0 && index < this.GetActiveGroupCount();
		}

		private bool IsValidIndex(int index)
		{
			return index >= 0 && index < this.groups.Count;
		}

		/// <summary>
		/// Parallel lists: kinds[i] is the kind of elements[i], and the methods below index both
		/// with the same i.
		/// </summary>
		private class ElementGroup
		{
			public List<REX.Common.Revit.Geometry.REXElement> elements;
			public List<Features2> kinds;

			public ElementGroup()
			{
				this.elements = new List<REX.Common.Revit.Geometry.REXElement>();
				this.kinds = new List<Features2>();
			}

			public void Reset()
			{
				this.kinds.Clear();
				this.elements.Clear();
			}

			/// <summary>
			/// Merges the kinds into one value. Any Both returns Both at once. Otherwise Secondary
			/// and Tertiary are OR-ed in when present, and Primary only when no Secondary is
			/// present. Example: {Primary, Secondary, Tertiary} gives Secondary | Tertiary,
			/// {Primary} gives Primary, and an empty list gives None.
			/// </summary>
			public Features2 GetKind()
			{
				bool hasTertiary = false;
				bool hasSecondary = false;
				bool hasPrimary = false;
				Features2 result = Features2.None;
				foreach (Features2 kind in this.kinds)
				{
					if (kind == Features2.Both)
					{
						return kind;
					}
					if (kind == Features2.Tertiary)
					{
						hasTertiary = true;
					}
					else if (kind == Features2.Primary)
					{
						hasPrimary = true;
					}
					else if (kind == Features2.Secondary)
					{
						hasSecondary = true;
					}
				}
				if (hasSecondary)
				{
					result |= Features2.Secondary;
				}
				if (!hasSecondary && hasPrimary)
				{
					result |= Features2.Primary;
				}
				if (hasTertiary)
				{
					result |= Features2.Tertiary;
				}
				return result;
			}

			/// <summary>
			/// Same merge as GetKind, but counting only kinds that pass MatchesLevel. A Both that
			/// passes still returns Both immediately.
			/// </summary>
			public Features2 GetFilteredKind(LevelFlags filter)
			{
				bool hasTertiary = false;
				bool hasSecondary = false;
				bool hasPrimary = false;
				Features2 result = Features2.None;
				foreach (Features2 kind in this.kinds)
				{
					if (this.MatchesLevel(kind, filter))
					{
						if (kind == Features2.Both)
						{
							return kind;
						}
						if (kind == Features2.Tertiary)
						{
							hasTertiary = true;
						}
						else if (kind == Features2.Primary)
						{
							hasPrimary = true;
						}
						else if (kind == Features2.Secondary)
						{
							hasSecondary = true;
						}
					}
				}
				if (hasSecondary)
				{
					result |= Features2.Secondary;
				}
				if (!hasSecondary && hasPrimary)
				{
					result |= Features2.Primary;
				}
				if (hasTertiary)
				{
					result |= Features2.Tertiary;
				}
				return result;
			}

			/// <summary>
			/// For the secondary, tertiary and column slots, finds the widest element and records
			/// whether it counts as material 1 or 2, then maps each filled slot to one ModeFlags
			/// value. Widths come from the base section's bounding box. The maxima start at 0.0 and
			/// the test is strict, so a zero-width element never fills a slot and the first of
			/// equally wide elements wins.
			/// </summary>
			public ModeFlags GetSidePosition()
			{
				double maxTertiary = 0.0;
				double maxSecondary = 0.0;
				double maxColumn = 0.0;
				bool hasTertiary = false;
				bool hasSecondary = false;
				bool hasColumn = false;
				int tertiaryMaterial = 0;
				int secondaryMaterial = 0;
				int columnMaterial = 0;
				ModeFlags result = ModeFlags.None;
				for (int i = 0; i < this.elements.Count; i++)
				{
					REX.Common.Revit.Geometry.REXElement element = this.elements[i];
					Features2 kind = this.kinds[i];
					// Elements that are not family instances keep StructuralMaterialType.Other.
					Autodesk.Revit.DB.FamilyInstance familyInstance = element.familyInst as Autodesk.Revit.DB.FamilyInstance;
					Autodesk.Revit.DB.Structure.StructuralMaterialType structuralMaterialType = Autodesk.Revit.DB.Structure.StructuralMaterialType.Other;
					double width = this.GetSectionWidth(element.sectionBase);
					if (familyInstance != null)
					{
						structuralMaterialType = REX.Common.Revit.Geometry.REXGeomUtility.GetFamilyMaterial(familyInstance);
					}
					// Columns fill the column slot whatever their kind. Concrete beams, concrete
					// floors and floors of material Other count as material 1; the remaining beams
					// and all braces count as material 2. Other floors and any other element type
					// are ignored. For the non-column types, Tertiary or Both updates the tertiary
					// slot, Secondary or Both updates the secondary slot, and Primary is ignored.
					if (element.typeElement == REX.Common.Revit.Geometry.REXElementType.Column)
					{
						if (structuralMaterialType == Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete && maxColumn < width)
						{
							hasColumn = true;
							columnMaterial = 1;
							maxColumn = width;
						}
						if (structuralMaterialType != Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete && maxColumn < width)
						{
							hasColumn = true;
							columnMaterial = 2;
							maxColumn = width;
						}
					}
					else if (element.typeElement == REX.Common.Revit.Geometry.REXElementType.Beam && structuralMaterialType == Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete || (element.typeElement == REX.Common.Revit.Geometry.REXElementType.Floor && structuralMaterialType == Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete || element.typeElement == REX.Common.Revit.Geometry.REXElementType.Floor && structuralMaterialType == Autodesk.Revit.DB.Structure.StructuralMaterialType.Other))
					{
						if (kind == Features2.Tertiary && maxTertiary < width)
						{
							hasTertiary = true;
							tertiaryMaterial = 1;
							maxTertiary = width;
						}
						if (kind == Features2.Secondary && maxSecondary < width)
						{
							hasSecondary = true;
							secondaryMaterial = 1;
							maxSecondary = width;
						}
						if (kind == Features2.Both && maxTertiary < width)
						{
							hasTertiary = true;
							tertiaryMaterial = 1;
							maxTertiary = width;
						}
						if (kind == Features2.Both && maxSecondary < width)
						{
							hasSecondary = true;
							secondaryMaterial = 1;
							maxSecondary = width;
						}
					}
					else if (element.typeElement == REX.Common.Revit.Geometry.REXElementType.Beam)
					{
						if (kind == Features2.Tertiary && maxTertiary < width)
						{
							hasTertiary = true;
							tertiaryMaterial = 2;
							maxTertiary = width;
						}
						if (kind == Features2.Secondary && maxSecondary < width)
						{
							hasSecondary = true;
							secondaryMaterial = 2;
							maxSecondary = width;
						}
						if (kind == Features2.Both && maxTertiary < width)
						{
							hasTertiary = true;
							tertiaryMaterial = 2;
							maxTertiary = width;
						}
						if (kind == Features2.Both && maxSecondary < width)
						{
							hasSecondary = true;
							secondaryMaterial = 2;
							maxSecondary = width;
						}
					}
					else if (element.typeElement == REX.Common.Revit.Geometry.REXElementType.Brace)
					{
						if (kind == Features2.Tertiary && maxTertiary < width)
						{
							hasTertiary = true;
							tertiaryMaterial = 2;
							maxTertiary = width;
						}
						if (kind == Features2.Secondary && maxSecondary < width)
						{
							hasSecondary = true;
							secondaryMaterial = 2;
							maxSecondary = width;
						}
						if (kind == Features2.Both && maxTertiary < width)
						{
							hasTertiary = true;
							tertiaryMaterial = 2;
							maxTertiary = width;
						}
						if (kind == Features2.Both && maxSecondary < width)
						{
							hasSecondary = true;
							secondaryMaterial = 2;
							maxSecondary = width;
						}
					}
				}
				// Each slot stores one material, so at most one flag of each pair is set:
				// secondary gives Read or Write, column gives Execute or Delete, tertiary gives
				// Modify or Admin. Example: a concrete Secondary beam 0.3 wide followed by a
				// non-concrete one 0.5 wide leaves material 2, so the result is Write.
				if (hasSecondary && secondaryMaterial == 1)
				{
					result |= ModeFlags.Read;
				}
				if (hasSecondary && secondaryMaterial == 2)
				{
					result |= ModeFlags.Write;
				}
				if (hasColumn && columnMaterial == 1)
				{
					result |= ModeFlags.Execute;
				}
				if (hasColumn && columnMaterial == 2)
				{
					result |= ModeFlags.Delete;
				}
				if (hasTertiary && tertiaryMaterial == 1)
				{
					result |= ModeFlags.Modify;
				}
				if (hasTertiary && tertiaryMaterial == 2)
				{
					result |= ModeFlags.Admin;
				}
				return result;
			}

			/// <summary>
			/// Keeps only the slots the filter selects: Medium keeps the secondary flag, Low the
			/// column flag and High the tertiary flag. Example: filter Low | High with a side
			/// position of Read | Delete | Modify returns Delete | Modify.
			/// </summary>
			public ModeFlags GetFilteredSidePosition(LevelFlags filter)
			{
				ModeFlags sidePosition = this.GetSidePosition();
				ModeFlags result = ModeFlags.None;
				if ((filter & LevelFlags.Medium) != LevelFlags.None)
				{
					if ((sidePosition & ModeFlags.Read) != ModeFlags.None)
					{
						result |= ModeFlags.Read;
					}
					else if ((sidePosition & ModeFlags.Write) != ModeFlags.None)
					{
						result |= ModeFlags.Write;
					}
				}
				if ((filter & LevelFlags.Low) != LevelFlags.None)
				{
					if ((sidePosition & ModeFlags.Execute) != ModeFlags.None)
					{
						result |= ModeFlags.Execute;
					}
					else if ((sidePosition & ModeFlags.Delete) != ModeFlags.None)
					{
						result |= ModeFlags.Delete;
					}
				}
				if ((filter & LevelFlags.High) != LevelFlags.None)
				{
					if ((sidePosition & ModeFlags.Modify) != ModeFlags.None)
					{
						result |= ModeFlags.Modify;
					}
					else if ((sidePosition & ModeFlags.Admin) != ModeFlags.None)
					{
						result |= ModeFlags.Admin;
					}
				}
				return result;
			}

			/// <summary>
			/// Returns the live list, not a copy.
			/// </summary>
			public List<REX.Common.Revit.Geometry.REXElement> GetElementList()
			{
				return this.elements;
			}

			/// <summary>
			/// Keeps element order. An element is kept when its own kind passes MatchesLevel.
			/// </summary>
			public List<REX.Common.Revit.Geometry.REXElement> FilterElements(LevelFlags filter)
			{
				List<REX.Common.Revit.Geometry.REXElement> list = new List<REX.Common.Revit.Geometry.REXElement>();
				for (int i = 0; i < this.kinds.Count; i++)
				{
					Features2 kind = this.kinds[i];
					if (this.MatchesLevel(kind, filter))
					{
						list.Add(this.elements[i]);
					}
				}
				return list;
			}

			/// <summary>
			/// Returns true at the first kind that passes MatchesLevel; this is what makes a group
			/// active.
			/// </summary>
			public bool HasKind(LevelFlags filter)
			{
				int i = 0;
				while (i < this.kinds.Count)
				{
					Features2 kind = this.kinds[i];
					if (this.MatchesLevel(kind, filter))
					{
						return true;
					}
					i++;
				}
				return false;
			}

			/// <summary>
			/// Uses Medium, Low and High together, so kinds sharing any of these bits match.
			/// </summary>
			public double GetWidth(REX.Common.Revit.Geometry.REXElement host)
			{
				LevelFlags filter = LevelFlags.Medium | LevelFlags.Low | LevelFlags.High;
				return this.ComputeWidth(host, filter);
			}

			public double GetWidthFor(REX.Common.Revit.Geometry.REXElement host, LevelFlags filter)
			{
				return this.ComputeWidth(host, filter);
			}

			/// <summary>
			/// A kind passes when it shares a bit with the filter. Both also passes any filter
			/// other than exactly Low, including None. Example: Both with Low | High passes by the
			/// second rule even if it shares no bit with the filter.
			/// </summary>
			private bool MatchesLevel(Features2 kind, LevelFlags filter)
			{
				return ((long)kind & (long)filter) != 0L || (kind == Features2.Both && filter != LevelFlags.Low);
			}

			/// <summary>
			/// Returns 0.0 at once when the host's line orientation code is 2. Otherwise it takes
			/// the largest width over matching elements that have a base section. Elements whose
			/// own orientation is not 2 use GetIntersectionWidth against the host; the rest use the
			/// section's bounding-box X extent, or twice the radius for a circle. Example: a
			/// circular section with rad 0.2 contributes 0.4.
			/// </summary>
			private double ComputeWidth(REX.Common.Revit.Geometry.REXElement host, LevelFlags filter)
			{
				double maxWidth = 0.0;
				double width = 0.0;
				int orient = 0;
				int hostOrient = REX.Common.Revit.Geometry.REXGeomUtility.GetTypeLineOrient(host.rvtStartPoint, host.rvtEndPoint);
				if (hostOrient != 2)
				{
					for (int i = 0; i < this.elements.Count; i++)
					{
						if (this.MatchesLevel(this.kinds[i], filter))
						{
							REX.Common.Revit.Geometry.REXElement element = this.elements[i];
							if (element.sectionBase != null)
							{
								orient = REX.Common.Revit.Geometry.REXGeomUtility.GetTypeLineOrient(element.rvtStartPoint, element.rvtEndPoint);
								if (orient != 2)
								{
									width = this.GetIntersectionWidth(host, element);
								}
								else if (element.sectionBase.type != REX.Common.Geometry.REXSectionType.Circle)
								{
									width = this.GetSectionWidth(element.sectionBase);
								}
								else
								{
									width = element.sectionBase.Dimens.rad * 2.0;
								}
								if (maxWidth < width)
								{
									maxWidth = width;
								}
							}
						}
					}
				}
				return maxWidth;
			}

			/// <summary>
			/// X extent of the bounding box of the section's contour face points, taken as the
			/// absolute difference between its first two points so their order does not matter.
			/// Returns 0.0 for a null section or an empty box.
			/// </summary>
			private double GetSectionWidth(REX.Common.Revit.Geometry.ParamSection section)
			{
				if (section != null)
				{
					Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(section.rvtContourFaceCoord);
					if (boundaryBox.Size != 0)
					{
						Autodesk.Revit.DB.XYZ min = boundaryBox[0];
						Autodesk.Revit.DB.XYZ max = boundaryBox[1];
						return Math.Abs(min.X - max.X);
					}
				}
				return 0.0;
			}

			/// <summary>
			/// Works in plan, with all four endpoints dropped to z = 0. The host line is offset by
			/// half its section width b to one side and then by the full width back to the other,
			/// giving the two edges of the host's band. The other element's line is crossed with
			/// both edges, and a band of the other's section height h is built around the segment
			/// between the two crossing points. Returns the X extent of the bounding box of that
			/// band's four corners.
			/// </summary>
			private double GetIntersectionWidth(REX.Common.Revit.Geometry.REXElement host, REX.Common.Revit.Geometry.REXElement other)
			{
				double hostWidth = host.sectionBase.Dimens.b;
				double otherHeight = other.sectionBase.Dimens.h;
				Autodesk.Revit.DB.XYZ hostStart = new Autodesk.Revit.DB.XYZ(host.rvtStartPoint.X, host.rvtStartPoint.Y, 0.0);
				Autodesk.Revit.DB.XYZ hostEnd = new Autodesk.Revit.DB.XYZ(host.rvtEndPoint.X, host.rvtEndPoint.Y, 0.0);
				Autodesk.Revit.DB.XYZ otherStart = new Autodesk.Revit.DB.XYZ(other.rvtStartPoint.X, other.rvtStartPoint.Y, 0.0);
				Autodesk.Revit.DB.XYZ otherEnd = new Autodesk.Revit.DB.XYZ(other.rvtEndPoint.X, other.rvtEndPoint.Y, 0.0);
				Autodesk.Revit.DB.XYZ direction = REX.Common.Revit.Geometry.REXGeomUtility.UnitVector(REX.Common.Revit.Geometry.REXGeomUtility.SubXYZ(hostEnd, hostStart));
				// Host direction turned by π/2 with TransofrmSinglePtFlat2Global to point across
				// the host. Start and end are then shifted half a width along it.
				direction = REX.Common.Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Global(direction, Math.PI / 2.0);
				hostStart = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(hostStart, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, hostWidth / 2.0));
				hostEnd = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(hostEnd, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, hostWidth / 2.0));
				// Turned by π to point back across the band, so offsetting the shifted edge by the
				// full width b reaches the opposite edge.
				direction = REX.Common.Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Global(direction, Math.PI);
				Autodesk.Revit.DB.XYZ hostOppositeStart = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(hostStart, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, hostWidth));
				Autodesk.Revit.DB.XYZ hostOppositeEnd = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(hostEnd, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, hostWidth));
				Autodesk.Revit.DB.XYZ crossPoint = new Autodesk.Revit.DB.XYZ();
				Autodesk.Revit.DB.XYZ oppositeCrossPoint = new Autodesk.Revit.DB.XYZ();
				REX.Common.Revit.Geometry.REXGeomUtility.PointCorssLine2D(otherStart, otherEnd, hostStart, hostEnd, false, out crossPoint);
				REX.Common.Revit.Geometry.REXGeomUtility.PointCorssLine2D(otherStart, otherEnd, hostOppositeStart, hostOppositeEnd, false, out oppositeCrossPoint);
				direction = REX.Common.Revit.Geometry.REXGeomUtility.UnitVector(REX.Common.Revit.Geometry.REXGeomUtility.SubXYZ(oppositeCrossPoint, crossPoint));
				// Same construction for the other element, across the segment between the two
				// crossings: half of h to one side, then the full h back.
				direction = REX.Common.Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Global(direction, Math.PI / 2.0);
				otherStart = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(crossPoint, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, otherHeight / 2.0));
				otherEnd = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(oppositeCrossPoint, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, otherHeight / 2.0));
				direction = REX.Common.Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Global(direction, Math.PI);
				Autodesk.Revit.DB.XYZ otherOppositeStart = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(otherStart, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, otherHeight));
				Autodesk.Revit.DB.XYZ otherOppositeEnd = REX.Common.Revit.Geometry.REXGeomUtility.AddXYZ(otherEnd, REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(direction, otherHeight));
				Autodesk.Revit.DB.XYZArray contour = new Autodesk.Revit.DB.XYZArray();
				contour.Append(otherStart);
				contour.Append(otherOppositeStart);
				contour.Append(otherEnd);
				contour.Append(otherOppositeEnd);
				// Only the bounding box of the four corners is used for the returned width.
				Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(contour);
				return boundaryBox[1].X - boundaryBox[0].X;
			}
		}
	}
}

/*
 * Builds reinforcement for one column cross-section. Calculate stores the section and bar layout
 * in fields and branches on the section type. It builds tie parts as DeformedBar data, then zone
 * cells along the height, then longitudinal bars, all written into the result struct. T and L
 * sections depend on FindStartIndex matching the outline's edge lengths to StressPoints; that
 * fixes StartIndex, and every corner is then reached as a WrapIndex offset from it.
 * GetSectionDimensions and GetLayoutDimensions read the section and StartIndex left by a prior
 * Calculate or SetInput. ComputeReinfAreas sums bar areas from supplied data, and SetLayers copies
 * supplied lists into a fresh result.
 */
using System;
using System.Collections.Generic;
using App.Roles;
using App.Steps;
using App.Zoning;
using GeometryModel;
using Primitives;
using Rcad.Common;
using RebarGeometry;
using RebarShapes;
using REX.Reinforcement;
using VectorMath;

namespace ColumnReinforcement
{
	/// <summary>
	/// Holds per-call state in instance fields. Each Calculate overwrites section, barLayout,
	/// result, tieBuilder and zoneLayout, and the T and L code reads the StartIndex left by the
	/// preceding FindStartIndex, so calls on one instance must not interleave.
	/// </summary>
	internal class ColumnReinforcementBuilder
	{
		static ColumnReinforcementBuilder()
		{
		}

		public ColumnReinforcementBuilder()
		{
		}

		public SectionModels.SectionData Calculate(ref Sections.SectionData input, RebarData.BarLayout layout)
		{
			this.section = input;
			this.barLayout = layout;
			// The result starts from default with only SectionType set. A type not handled below,
			// or a T or L outline that FindStartIndex cannot match, comes back with no parts,
			// nodes or cells.
			this.result = default(SectionModels.SectionData);
			this.result.SectionType = this.section.SectionType;
			switch (this.section.SectionType)
			{
			case REX.Common.Geometry.REXSectionType.Circular:
				this.BuildCircular();
				break;
			case REX.Common.Geometry.REXSectionType.Polygonal:
				// An outline with IsValid false is reversed in place before anything is built.
				// ReversePolygon also reorders LayerIndices and remaps the two Indices entries so
				// they fit the new vertex order, and all the tie and bar code after it reads the
				// reversed data.
				if (!this.section.IsValid)
				{
					this.ReversePolygon();
				}
				this.BuildPolygonal();
				break;
			case REX.Common.Geometry.REXSectionType.SectionT:
				// FindStartIndex must succeed before the T builder runs, because every corner it
				// uses is an offset from StartIndex. On failure nothing is built and the result
				// keeps only SectionType.
				if (this.FindStartIndex())
				{
					this.BuildTSection();
				}
				break;
			case REX.Common.Geometry.REXSectionType.SectionL:
				if (this.FindStartIndex())
				{
					this.BuildLSection();
				}
				break;
			}
			// The T and L tie builders store corner indices in CodeYear and CodeVersion, and they
			// are handed back through the ref input with the outline they index (reversed by
			// FindStartIndex for the other winding).
			input.CodeYear = this.section.CodeYear;
			// Returns any rewritten StrainValues (the reversed outline) and the
			// CodeYear/CodeVersion corner indices to the caller together.
			input.CodeVersion = this.section.CodeVersion;
			input.StrainValues = this.section.StrainValues;
			return this.result;
		}

		/// <summary>
		/// Replaces the result with one built only from the supplied lists. SetNodes leaves nodes
		/// at default for an empty list. SetParts fills parts and cells only when both lists have
		/// the same nonzero count, so a mismatch leaves parts and cells unset while nodes may still
		/// be filled.
		/// </summary>
		public SectionModels.SectionData SetLayers(List<PointPattern> nodes, List<GeometryState> parts, List<List<ProfilePoint>> cells)
		{
			this.result = default(SectionModels.SectionData);
			this.SetNodes(nodes);
			this.SetParts(parts, cells);
			return this.result;
		}

		/// <summary>
		/// Reports L-section sizes from the stored outline. The origin is always the StartIndex
		/// vertex; the other outputs are filled only for SectionL and otherwise stay zero with zero
		/// axis arrays. Corners are offsets from StartIndex through WrapIndex. For a 6-vertex
		/// outline with StartIndex 4: offset 2 is vertex 0, 3 is vertex 1, 4 is vertex 2, 1 is
		/// vertex 5 and -1 is vertex 3.
		/// </summary>
		public void GetSectionDimensions(out double length, out double width, out double legLength, out double legWidth, out double[] lengthAxis, out double[] widthAxis, out double[] origin)
		{
			length = 0.0;
			width = 0.0;
			legLength = 0.0;
			legWidth = 0.0;
			lengthAxis = new double[3];
			widthAxis = new double[3];
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			origin = outline[this.StartIndex].ToArray();
			if (this.section.SectionType == REX.Common.Geometry.REXSectionType.SectionL)
			{
				legLength = this.Distance(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
				legWidth = this.Distance(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
				// The axes are the edge vectors from the start vertex to its previous and next
				// vertices, so their magnitudes equal length and width rather than being unit
				// vectors.
				RCADVector lengthVector = new RCADVector(outline[this.WrapIndex(this.StartIndex, 0, outline.Count)], outline[this.WrapIndex(this.StartIndex, -1, outline.Count)]);
				length = lengthVector.Length;
				lengthAxis = lengthVector.ToArray();
				RCADVector widthVector = new RCADVector(outline[this.WrapIndex(this.StartIndex, 0, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)]);
				width = widthVector.Length;
				widthAxis = widthVector.ToArray();
			}
		}

		/// <summary>
		/// Reports T-section sizes from the stored outline and StartIndex, with non-T sections
		/// leaving the sizes at zero. The flange is the edge at offsets 2→3, the web width is the
		/// edge at 6→5, the flange depth is the edge at 2→1, and length runs from the start vertex
		/// back to offset -1.
		/// </summary>
		public void GetLayoutDimensions(out double length, out double totalWidth, out double flangeWidth, out double webWidth, out double flangeDepth, out double[] lengthAxis, out double[] flangeAxis, out double[] origin)
		{
			length = 0.0;
			totalWidth = 0.0;
			flangeWidth = 0.0;
			webWidth = 0.0;
			flangeDepth = 0.0;
			lengthAxis = new double[3];
			flangeAxis = new double[3];
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			origin = outline[this.StartIndex].ToArray();
			if (this.section.SectionType == REX.Common.Geometry.REXSectionType.SectionT)
			{
				flangeWidth = this.Distance(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
				webWidth = this.Distance(outline[this.WrapIndex(this.StartIndex, 6, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)]);
				flangeDepth = this.Distance(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)]);
				RCADVector lengthVector = new RCADVector(outline[this.WrapIndex(this.StartIndex, 0, outline.Count)], outline[this.WrapIndex(this.StartIndex, -1, outline.Count)]);
				length = lengthVector.Length;
				lengthAxis = lengthVector.ToArray();
				// flangeAxis is the unnormalised 2→3 edge vector, so its magnitude equals
				// flangeWidth.
				RCADVector flangeVector = new RCADVector(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
				flangeAxis = flangeVector.ToArray();
				// The total width adds the start edge 0→1 to the flange width. For example, a
				// flange of 600 and an edge of 250 give 850.
				totalWidth = flangeWidth + this.Distance(outline[this.WrapIndex(this.StartIndex, 0, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)]);
			}
		}

		/// <summary>
		/// Prepares the stored section the way Calculate does, but builds nothing. Invalid polygons
		/// are reversed, and T and L outlines get StartIndex from FindStartIndex. If no match is
		/// found, StartIndex and IsReversed keep their earlier values. Circular and other types are
		/// only stored. Unlike Calculate, the rewritten outline is not copied back into input here.
		/// </summary>
		public void SetInput(ref Sections.SectionData input)
		{
			this.section = input;
			REX.Common.Geometry.REXSectionType sectionType = this.section.SectionType;
			if (sectionType != REX.Common.Geometry.REXSectionType.Polygonal)
			{
				if (sectionType != REX.Common.Geometry.REXSectionType.SectionT)
				{
					if (sectionType != REX.Common.Geometry.REXSectionType.SectionL)
					{
						return;
					}
					this.FindStartIndex();
				}
				else
				{
					this.FindStartIndex();
				}
			}
			else if (!this.section.IsValid)
			{
				this.ReversePolygon();
			}
		}

		/// <summary>
		/// Builds one new area record per calculation point and sums the cross-section areas of
		/// bars that pass through the point's height. Each entry of points must be a
		/// ReinfAreaColumn, because the as-cast gives null otherwise and reading Position then
		/// throws. Only polygonal and circular sections add entries, so other types return fewer
		/// entries than points. A null points list returns an empty list.
		/// </summary>
		public List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea> ComputeReinfAreas(SectionModels.SectionData layout, Sections.SectionData input, List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea> points, double ratio)
		{
			List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea> list = new List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea>();
			if (points != null)
			{
				// The two strip rectangles depend only on the section's bounding box and ratio, so
				// they are computed once per call. Side 1 and side 2 cut the box along its two
				// different edge directions (see GetStripRegion).
				double[] stripH = this.GetStripRegion(input, ratio, 1);
				double[] stripB = this.GetStripRegion(input, ratio, 2);
				for (int i = 0; i < points.Count; i++)
				{
					REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn source = points[i] as REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn;
					REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn area = new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn(source.Position);
					if (input.SectionType == REX.Common.Geometry.REXSectionType.Polygonal)
					{
						// Point numbers here are 1-based as in vectorOps. Only the segment from a
						// bar's point 1 to point 2 is tested, so a point whose height lies beyond
						// that first segment adds nothing for that bar.
						int first = 1;
						for (int j = 0; j < layout.NodeCount; j++)
						{
							double[] start = vectorOps.GetPoint(layout.Nodes[j].Points, first);
							double[] end = vectorOps.GetPoint(layout.Nodes[j].Points, first + 1);
							// The probe takes the bar's XY and the calculation point's height, so
							// PointOnLine decides whether that height lies within the bar's first
							// segment.
							double[] probe = new double[]
							{
								start[0],
								start[1],
								area.Position
							};
							if (REX.Common.Geometry.REXGeomUtilityBase.PointOnLine(start, end, probe))
							{
								if (REX.Common.Geometry.REXGeomUtilityBase.InsideObjectXY(stripH, probe))
								{
									// A bar counts once for each strip that contains it, so a bar
									// inside both strips adds to both H and B. The area is
									// π·(Radius/2)², so a Radius of 20 adds π·100 ≈ 314.16.
									area.ReinfAlongH += Math.PI * Math.Pow(layout.Nodes[j].Radius / 2.0, 2.0);
								}
								if (REX.Common.Geometry.REXGeomUtilityBase.InsideObjectXY(stripB, probe))
								{
									area.ReinfAlongB += Math.PI * Math.Pow(layout.Nodes[j].Radius / 2.0, 2.0);
								}
							}
						}
						// Edges hold the splice bars built by CreateLongitudinalBars. Their
						// EdgeCount is 0 when there are no splices, so this loop then never reads
						// the null Edges array.
						for (int k = 0; k < layout.EdgeCount; k++)
						{
							double[] start = vectorOps.GetPoint(layout.Edges[k].Points, first);
							double[] end = vectorOps.GetPoint(layout.Edges[k].Points, first + 1);
							double[] probe = new double[]
							{
								start[0],
								start[1],
								area.Position
							};
							if (REX.Common.Geometry.REXGeomUtilityBase.PointOnLine(start, end, probe))
							{
								if (REX.Common.Geometry.REXGeomUtilityBase.InsideObjectXY(stripH, probe))
								{
									area.ReinfAlongH += Math.PI * Math.Pow(layout.Edges[k].Radius / 2.0, 2.0);
								}
								if (REX.Common.Geometry.REXGeomUtilityBase.InsideObjectXY(stripB, probe))
								{
									area.ReinfAlongB += Math.PI * Math.Pow(layout.Edges[k].Radius / 2.0, 2.0);
								}
							}
						}
						list.Add(area);
					}
					else if (input.SectionType == REX.Common.Geometry.REXSectionType.Circular)
					{
						int first = 1;
						for (int j = 0; j < layout.NodeCount; j++)
						{
							double[] start = vectorOps.GetPoint(layout.Nodes[j].Points, first);
							double[] end = vectorOps.GetPoint(layout.Nodes[j].Points, first + 1);
							double[] probe = new double[]
							{
								start[0],
								start[1],
								area.Position
							};
							if (REX.Common.Geometry.REXGeomUtilityBase.PointOnLine(start, end, probe))
							{
								area.ReinfAlongB += Math.PI * Math.Pow(layout.Nodes[j].Radius / 2.0, 2.0);
							}
						}
						for (int k = 0; k < layout.EdgeCount; k++)
						{
							double[] start = vectorOps.GetPoint(layout.Edges[k].Points, first);
							double[] end = vectorOps.GetPoint(layout.Edges[k].Points, first + 1);
							double[] probe = new double[]
							{
								start[0],
								start[1],
								area.Position
							};
							if (REX.Common.Geometry.REXGeomUtilityBase.PointOnLine(start, end, probe))
							{
								area.ReinfAlongB += Math.PI * Math.Pow(layout.Edges[k].Radius / 2.0, 2.0);
							}
						}
						list.Add(area);
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Returns a 4-point rectangle (12 doubles) covering the fraction ratio of the boundary box
		/// along one direction. Corners are numbered 1:(x1,y1) 2:(x1,y2) 3:(x2,y2) 4:(x2,y1). Side
		/// 1 starts at corner 2 with the ratio edge 2–3 (along X) and the full edge 3–4 (along Y).
		/// Side 2 starts at corner 3 with ratio edge 3–4 (along Y) and full edge 4–1 (along X).
		/// With ratio 0.25 and a box 400 wide on the ratio edge, the strip is 100 wide. A null
		/// bounding box gives a null region.
		/// </summary>
		private double[] GetStripRegion(Sections.SectionData input, double ratio, int side)
		{
			double[] region = null;
			double[] boundaryBox = REX.Common.Geometry.REXGeomUtilityBase.GetBoundaryBox(input.StrainValues);
			if (boundaryBox != null)
			{
				region = new double[12];
				double[] corners = new double[12];
				vectorOps.SetPoint(corners, 1, vectorOps.GetX(boundaryBox, 1), vectorOps.GetY(boundaryBox, 1), vectorOps.GetZ(boundaryBox, 1));
				vectorOps.SetPoint(corners, 2, vectorOps.GetX(boundaryBox, 1), vectorOps.GetY(boundaryBox, 2), vectorOps.GetZ(boundaryBox, 1));
				vectorOps.SetPoint(corners, 3, vectorOps.GetX(boundaryBox, 2), vectorOps.GetY(boundaryBox, 2), vectorOps.GetZ(boundaryBox, 2));
				vectorOps.SetPoint(corners, 4, vectorOps.GetX(boundaryBox, 2), vectorOps.GetY(boundaryBox, 1), vectorOps.GetZ(boundaryBox, 2));
				// count is 4 because the array holds four xyz points. The modulo wraps corner
				// numbers past 4 back to 1, so (2+2)%4+1 gives corner 1.
				int count = corners.Length / 3;
				double[] first = vectorOps.GetPoint(corners, side % count + 1);
				double[] second = vectorOps.GetPoint(corners, (side + 1) % count + 1);
				double[] edge = angleMath.Subtract(first, second);
				double[] direction = angleMath.Normalize(edge);
				vectorOps.CopyPoint(region, 1, first, 1);
				vectorOps.CopyPoint(region, 2, angleMath.Add(first, angleMath.Scale(direction, angleMath.Magnitude(edge) * ratio)), 1);
				first = vectorOps.GetPoint(corners, (side + 1) % count + 1);
				second = vectorOps.GetPoint(corners, (side + 2) % count + 1);
				edge = angleMath.Subtract(first, second);
				direction = angleMath.Normalize(edge);
				// Points 3 and 4 are points 2 and 1 moved the full length of the next box edge,
				// which closes the rectangle across the whole box in the other direction.
				vectorOps.CopyPoint(region, 3, angleMath.Add(vectorOps.GetPoint(region, 2), angleMath.Scale(direction, angleMath.Magnitude(edge))), 1);
				vectorOps.CopyPoint(region, 4, angleMath.Add(vectorOps.GetPoint(region, 1), angleMath.Scale(direction, angleMath.Magnitude(edge))), 1);
			}
			return region;
		}

		/// <summary>
		/// Copies the node list into a fresh array on the result. An empty list leaves NodeCount
		/// and Nodes at their default values.
		/// </summary>
		private void SetNodes(List<PointPattern> nodes)
		{
			if (nodes.Count != 0)
			{
				this.result.NodeCount = nodes.Count;
				this.result.Nodes = new PointPattern[nodes.Count];
				for (int i = 0; i < nodes.Count; i++)
				{
					this.result.Nodes[i] = nodes[i];
				}
			}
		}

		/// <summary>
		/// Parts and cells are paired by position, so both lists must have the same nonzero count
		/// or nothing is written. An empty inner cell list leaves its slot in Cells null rather
		/// than holding an empty array.
		/// </summary>
		private void SetParts(List<GeometryState> parts, List<List<ProfilePoint>> cells)
		{
			if (parts.Count != 0 && parts.Count == cells.Count)
			{
				this.result.PartCount = parts.Count;
				this.result.Parts = new GeometryState[parts.Count];
				this.result.Cells = new ProfilePoint[cells.Count][];
				for (int i = 0; i < parts.Count; i++)
				{
					this.result.Parts[i] = parts[i];
				}
				for (int j = 0; j < cells.Count; j++)
				{
					List<ProfilePoint> list = cells[j];
					if (list.Count != 0)
					{
						this.result.Cells[j] = new ProfilePoint[list.Count];
						for (int k = 0; k < list.Count; k++)
						{
							this.result.Cells[j][k] = list[k];
						}
					}
				}
			}
		}

		/// <summary>
		/// Finds the outline vertex from which successive edge lengths equal StressPoints[0], [1]
		/// and so on, each within an absolute 0.01. It tries every start on the stored winding
		/// first and sets StartIndex with IsReversed false. If that fails, it reverses the outline,
		/// and on a match replaces StrainValues with the reversed points so later index offsets
		/// read the same order. For example, StressPoints {300, 200} on a rectangle with edges
		/// 200,300,200,300 from vertex 0 matches at vertex 1. If neither winding matches, it
		/// returns false and changes nothing.
		/// </summary>
		private bool FindStartIndex()
		{
			bool found = false;
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			int count = outline.Count;
			for (int i = 0; i < count; i++)
			{
				found = true;
				int edgeCount = this.section.StressPoints.GetLength(0);
				for (int j = 0; j < edgeCount; j++)
				{
					// WrapIndex lets the comparison run past the last vertex back to vertex 0, so
					// a start near the end still checks a full run of edges.
					int index = this.WrapIndex(i, j, count);
					int index2 = this.WrapIndex(i, j + 1, count);
					if (Math.Abs(this.Distance(outline[index], outline[index2]) - this.section.StressPoints[j]) > 0.01)
					{
						found = false;
						break;
					}
				}
				if (found)
				{
					this.StartIndex = i;
					this.IsReversed = false;
					return true;
				}
			}
			outline.Reverse();
			count = outline.Count;
			for (int i = 0; i < count; i++)
			{
				found = true;
				int edgeCount = this.section.StressPoints.GetLength(0);
				for (int j = 0; j < edgeCount; j++)
				{
					int index3 = this.WrapIndex(i, j, count);
					int index4 = this.WrapIndex(i, j + 1, count);
					if (Math.Abs(this.Distance(outline[index3], outline[index4]) - this.section.StressPoints[j]) > 0.01)
					{
						found = false;
					}
				}
				if (found)
				{
					this.section.StrainValues = outline.ToArray();
					this.StartIndex = i;
					this.IsReversed = true;
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Reverses the winding in place while keeping point 1 fixed by swapping points i and
		/// count−i+2. For count 5 the loop swaps 2↔5 and 3↔4, giving the order 1,5,4,3,2. For count
		/// 4 only 2↔4 is swapped and point 3 stays. LayerIndices must hold at least count entries,
		/// since it is fully reversed in parallel.
		/// </summary>
		private void ReversePolygon()
		{
			double[] buffer = new double[3];
			int count = this.section.StrainValues.Length / 3;
			int i;
			for (i = 2; i <= (int)(count / 2.0 + 0.5); i++)
			{
				vectorOps.CopyPoint(buffer, 1, this.section.StrainValues, i);
				vectorOps.CopyPoint(this.section.StrainValues, i, this.section.StrainValues, count - i + 2);
				vectorOps.CopyPoint(this.section.StrainValues, count - i + 2, buffer, 1);
			}
			for (i = 0; i < count / 2; i++)
			{
				int barCount = this.section.LayerIndices[i];
				this.section.LayerIndices[i] = this.section.LayerIndices[count - i - 1];
				this.section.LayerIndices[count - i - 1] = barCount;
			}
			// Indices hold 1-based starting vertices of two edges. Under the new numbering, the
			// edge v→v+1 starts at count−v+1, so the two entries swap places and keep ascending
			// order. For example, count 6 with Indices (2,4) becomes (3,5).
			if (this.section.Indices.Length > 1)
			{
				int firstIndex = this.section.Indices[0];
				this.section.Indices[0] = count - this.section.Indices[1] + 1;
				this.section.Indices[1] = count - firstIndex + 1;
			}
		}

		/// <summary>
		/// Computes the zone length along the column and one set of zone cells per tie part, so it
		/// must run after a tie builder has set PartCount. The length starts from ShearModulus less
		/// Thickness (hollow) or Area, InertiaY, TorsionConstant and one tie-bar LowerBound, which
		/// is taken from Segments[Priority].
		/// </summary>
		private void BuildZones()
		{
			double length;
			if (this.section.IsHollow)
			{
				length = this.section.ShearModulus - this.section.Thickness - this.section.InertiaY - this.section.TorsionConstant - this.barLayout.Segments[this.section.Priority].LowerBound;
			}
			else
			{
				length = this.section.ShearModulus - this.section.Area - this.section.InertiaY - this.section.TorsionConstant - this.barLayout.Segments[this.section.Priority].LowerBound;
			}
			// For the Language shape the alternative deduction using Width is taken whenever it
			// gives the shorter length.
			if (this.section.Shape == RoleKind.Language)
			{
				double reduced = this.section.ShearModulus - this.section.InertiaY - this.section.TorsionConstant - this.barLayout.Segments[this.section.Priority].LowerBound - this.section.Width;
				if (reduced < length)
				{
					length = reduced;
				}
			}
			// Every orientation other than Single removes one more tie-bar LowerBound from the
			// length.
			if (this.section.Orientation != StepKind.Single)
			{
				length -= this.barLayout.Segments[this.section.Priority].LowerBound;
			}
			double hookOffset = 0.0;
			// When the longitudinal segment (Segments[RowCount]) has a nonzero Precision, half its
			// UpperBound is removed from the length and also used as hookOffset, which shifts
			// every zone start upward.
			if (this.barLayout.Segments[this.section.RowCount].Precision != 0)
			{
				hookOffset = this.barLayout.Segments[this.section.RowCount].UpperBound * 0.5;
				length -= this.barLayout.Segments[this.section.RowCount].UpperBound * 0.5;
			}
			if (this.barLayout.Segments[this.section.RowCount].Order != 0 && this.section.Shape == RoleKind.Families)
			{
				length -= this.barLayout.Segments[this.section.RowCount].UpperBound * 0.5;
			}
			// Cells are reallocated to match PartCount. This replaces any cells already in the
			// result.
			this.result.Cells = new ProfilePoint[this.result.PartCount][];
			for (int i = 0; i < this.result.PartCount; i++)
			{
				// Zone starts for successive parts are one tie-bar LowerBound apart, beginning
				// half a bar above TorsionConstant + hookOffset. With LowerBound 10,
				// TorsionConstant 40 and hookOffset 0, part 0 starts at 45 and part 1 at 55. The
				// zoneLayout field ends up holding the last part's layout.
				this.zoneLayout = new ZoneLayout(length, this.section.OffsetX, this.section.OffsetZ, this.section.OffsetY, (int)this.section.Geometry, this.section.TorsionConstant + hookOffset + ((double)i + 0.5) * this.barLayout.Segments[this.section.Priority].LowerBound);
				this.result.Cells[i] = this.zoneLayout.GetZones();
			}
			this.result.CellCount = (int)this.section.Geometry;
		}

		/// <summary>
		/// The order matters: the tie must exist before zones (they use PartCount) and before bar
		/// placement (it reads Parts[0]).
		/// </summary>
		private void BuildCircular()
		{
			this.BuildCircularTie();
			this.BuildZones();
			this.PlaceCircularBars();
		}

		/// <summary>
		/// DoubleClosed and Review share the split-tie builder, and the same
		/// tie-then-zones-then-bars order as the circular case applies.
		/// </summary>
		private void BuildPolygonal()
		{
			switch (this.section.Orientation)
			{
			case StepKind.Single:
				this.BuildClosedTie();
				break;
			case StepKind.DoubleClosed:
			case StepKind.Review:
				this.BuildDoubleTies();
				break;
			case StepKind.Lapped:
				this.BuildOpenTie();
				break;
			}
			this.BuildZones();
			this.PlacePolygonalBars();
		}

		/// <summary>
		/// Only Single and Lapped build T ties. The later steps read Parts[0] and Parts[1], which
		/// only those two tie builders create.
		/// </summary>
		private void BuildTSection()
		{
			switch (this.section.Orientation)
			{
			case StepKind.Single:
				this.BuildTSectionClosedTies();
				break;
			case StepKind.Lapped:
				this.BuildTSectionOpenTies();
				break;
			}
			this.BuildZones();
			this.PlaceTSectionBars();
		}

		private void BuildLSection()
		{
			switch (this.section.Orientation)
			{
			case StepKind.Single:
				this.BuildLSectionClosedTies();
				break;
			case StepKind.Lapped:
				this.BuildLSectionOpenTies();
				break;
			}
			this.BuildZones();
			this.PlaceLSectionBars();
		}

		/// <summary>
		/// The bars are placed on a circle around the ThermalExpansion centre, with ElasticModulus
		/// passed as BuildCircularTie's radius. The tie part's Scale plus OriginX and the
		/// longitudinal LowerBound are also passed, and LayerIndices[0] gives the number of bars.
		/// The fixed axis (0,1,0) goes in as values.
		/// </summary>
		private void PlaceCircularBars()
		{
			double[] coordinates = null;
			double[] directions = null;
			double[] axis = new double[3];
			axis[1] = 1.0;
			double[] values = axis;
			int count = solver.PlaceCircular(out coordinates, out directions, this.section.ThermalExpansion, values, this.section.ElasticModulus, this.result.Parts[0].Scale + this.result.Parts[0].OriginX, this.section.LayerIndices[0], this.barLayout.Segments[this.section.RowCount].LowerBound, true);
			this.CreateLongitudinalBars(coordinates, directions, count);
		}

		/// <summary>
		/// Single and Lapped place bars against the single tie part. DoubleClosed and Review pass
		/// every part plus Orientation and Indices to PlaceGeneral, so the solver can use the split
		/// ties.
		/// </summary>
		private void PlacePolygonalBars()
		{
			double[] coordinates = null;
			double[] directions = null;
			int count;
			switch (this.section.Orientation)
			{
			case StepKind.Single:
				count = solver.PlaceClosed(out coordinates, out directions, this.result.Parts[0], this.section.LayerIndices, this.barLayout.Segments[this.section.RowCount].LowerBound);
				break;
			case StepKind.Lapped:
				count = solver.PlaceOpen(out coordinates, out directions, this.result.Parts[0], this.section.LayerIndices, this.barLayout.Segments[this.section.RowCount].LowerBound, true);
				break;
			default:
				count = solver.PlaceGeneral(out coordinates, out directions, this.result.Parts, this.section.Orientation, this.section.LayerIndices, this.section.Indices, this.barLayout.Segments[this.section.RowCount].LowerBound);
				break;
			}
			this.CreateLongitudinalBars(coordinates, directions, count);
		}

		/// <summary>
		/// Places T-section longitudinal bars in fixed corner and inner spots first, then spreads
		/// extra bars along the faces. The spreading uses counts from LayerIndices[0] (along) and
		/// LayerIndices[1] (across). Only Single and Lapped fill barPoints, so any other
		/// orientation passes zero bars on. tieDiameter and mandrel come from the first tie part's
		/// OriginX and OriginY.
		/// </summary>
		private void PlaceTSectionBars()
		{
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			RCADVector direction = new RCADVector();
			List<RCADVector> directions = new List<RCADVector>();
			List<RCADPoint> barPoints = new List<RCADPoint>();
			int barCount = 0;
			double diameter = this.barLayout.Segments[this.section.RowCount].LowerBound;
			double tieDiameter = this.result.Parts[0].OriginX;
			double mandrel = this.result.Parts[0].OriginY;
			switch (this.section.Orientation)
			{
			case StepKind.Single:
			case StepKind.Lapped:
			{
				// The first ten entries are fixed, and the later code refers to them by position.
				// Outline offsets are counted from StartIndex. 0 is at 3, 1 at 4, 2 at part-0
				// SecondaryCurve point 3, 3 at its point 4, 4 at 7, 5 at 0, 6 at 1 and 7 at 6.
				// Entries 8 and 9 come from OffsetIntersection. Added bars are appended after
				// these, so the indices 0–9 stay valid.
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].SecondaryCurve, 3)), outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.StartIndex], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].SecondaryCurve, 4)), outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], outline[this.WrapIndex(this.StartIndex, 6, outline.Count)], outline[this.StartIndex], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 6, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				// Entries 8 and 9 sit where the two tie parts cross. Each is the intersection of a
				// part-0 tie leg and the part-1 leg 2→3, both pushed inward by half the tie plus
				// bar diameter.
				RCADPoint innerPoint = this.OffsetIntersection(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 1)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 4)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 2)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 3)), tieDiameter, tieDiameter, diameter, true, false, out direction);
				barPoints.Add(innerPoint);
				directions.Add(direction);
				RCADPoint innerPoint2 = this.OffsetIntersection(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 3)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 2)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 2)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 3)), tieDiameter, tieDiameter, diameter, true, false, out direction);
				barPoints.Add(innerPoint2);
				directions.Add(direction);
				List<RCADPoint> added = null;
				int alongCount = this.section.LayerIndices[0];
				int flangeCount = 0;
				int webCount = 0;
				int tipCount = 0;
				// A count of 4 means only corner bars along these faces. This gives the same split
				// of 2, 2 and 2 that the general formula produces when every ratio rounds to 2.
				if (alongCount == 4)
				{
					flangeCount = 2;
					webCount = 2;
					tipCount = 2;
				}
				else
				{
					// Adding 0.49999 before Math.Round acts as a ceiling unless the value is
					// within about 0.00001 above a whole number. For example, a ratio of 0.3 with
					// alongCount 6 gives 1.8 → 2.29999 → 2, and 2.3 rounds up to 3.
					tipCount = (int)Math.Round(this.Distance(barPoints[7], barPoints[9]) / this.Distance(barPoints[6], barPoints[7]) * (double)alongCount + 0.49999);
					if (tipCount < 2)
					{
						tipCount = 2;
					}
					webCount = (int)Math.Round(this.Distance(barPoints[6], barPoints[8]) / this.Distance(barPoints[6], barPoints[7]) * (double)alongCount + 0.49999);
					if (webCount < 2)
					{
						webCount = 2;
					}
					// The flange takes what remains. The +2 adds back the end bars shared with the
					// web and tip runs. With alongCount 6, webCount 3 and tipCount 2, flangeCount
					// is 6−3−2+2 = 3. A result of 2 or less leaves the flange faces with only
					// their corner bars.
					flangeCount = alongCount - webCount - tipCount + 2;
				}
				if (flangeCount > 2)
				{
					int segmentCount = flangeCount;
					// DistributeBars with skipEnds true returns count−2 interior bars, so a
					// flangeCount of 3 adds one bar on each of the two faces. Every bar added on a
					// face gets the single normal returned for that face.
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], barPoints[0], barPoints[1], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], barPoints[2], barPoints[3], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				if (webCount > 2)
				{
					int segmentCount = webCount;
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], barPoints[6], barPoints[8], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], barPoints[3], barPoints[5], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				if (tipCount > 2)
				{
					int segmentCount = tipCount;
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.WrapIndex(this.StartIndex, 6, outline.Count)], barPoints[9], barPoints[7], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], outline[this.StartIndex], barPoints[4], barPoints[2], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				// The across count is split between two runs sharing one bar, hence the +1. For
				// example, acrossCount 5 with ratio 0.4 gives 2.0 → 2, and the second run gets
				// 5−2+1 = 4.
				int acrossCount = this.section.LayerIndices[1];
				int acrossFirst = 0;
				int acrossSecond = 0;
				if (acrossCount == 3)
				{
					acrossFirst = 2;
					acrossSecond = 2;
				}
				else
				{
					acrossFirst = (int)Math.Round(this.Distance(barPoints[0], barPoints[8]) / this.Distance(barPoints[0], barPoints[3]) * (double)acrossCount + 0.49999);
					if (acrossFirst < 2)
					{
						acrossFirst = 2;
					}
					acrossSecond = acrossCount - acrossFirst + 1;
				}
				if (acrossFirst > 2)
				{
					int segmentCount = acrossFirst;
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], barPoints[8], barPoints[0], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], barPoints[1], barPoints[9], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				if (acrossSecond > 2)
				{
					int segmentCount = acrossSecond;
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 0, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], barPoints[5], barPoints[6], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 6, outline.Count)], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)], barPoints[7], barPoints[4], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				// barCount stays 0 unless the switch filled barPoints, so CreateLongitudinalBars
				// then builds no nodes.
				barCount = barPoints.Count;
				break;
			}
			}
			this.CreateLongitudinalBars(this.ToCoordinates(barPoints), this.ToComponents(directions), barCount);
		}

		/// <summary>
		/// Flattens points into consecutive xyz triples. This is the layout vectorOps reads, where
		/// point n sits at 3(n−1).
		/// </summary>
		private double[] ToCoordinates(List<RCADPoint> points)
		{
			double[] array = new double[points.Count * 3];
			for (int i = 0; i < points.Count; i++)
			{
				array[i * 3] = points[i].X;
				array[i * 3 + 1] = points[i].Y;
				array[i * 3 + 2] = points[i].Z;
			}
			return array;
		}

		private double[] ToComponents(List<RCADVector> vectors)
		{
			double[] array = new double[vectors.Count * 3];
			for (int i = 0; i < vectors.Count; i++)
			{
				array[i * 3] = vectors[i].X;
				array[i * 3 + 1] = vectors[i].Y;
				array[i * 3 + 2] = vectors[i].Z;
			}
			return array;
		}

		/// <summary>
		/// Places L-section longitudinal bars with the same pattern as the T code: eight fixed
		/// points, then runs spread across and along the legs. Outline offsets are from StartIndex.
		/// 0 is at 1, 1 at 2, 2 at part-0 SecondaryCurve point 3, 3 at 0, 4 at 5, 5 at a part-1
		/// SecondaryCurve point, 6 at 4, and 7 is the inner tie crossing.
		/// </summary>
		private void PlaceLSectionBars()
		{
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			RCADVector direction = new RCADVector();
			List<RCADVector> directions = new List<RCADVector>();
			List<RCADPoint> barPoints = new List<RCADPoint>();
			int barCount = 0;
			double diameter = this.barLayout.Segments[this.section.RowCount].LowerBound;
			double tieDiameter = this.result.Parts[0].OriginX;
			double mandrel = this.result.Parts[0].OriginY;
			switch (this.section.Orientation)
			{
			case StepKind.Single:
			case StepKind.Lapped:
			{
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].SecondaryCurve, 3)), outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], outline[this.StartIndex], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.StartIndex], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				// The Lapped part-1 tie list has one extra leading vertex (4 before 5, start,
				// crossing, 4, 5). The point numbers read for Lapped are therefore one higher than
				// for Single, here and at the inner crossing below.
				if (this.section.Orientation == StepKind.Single)
				{
					barPoints.Add(this.CornerBarPoint(new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].SecondaryCurve, 3)), outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				}
				else
				{
					barPoints.Add(this.CornerBarPoint(new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].SecondaryCurve, 4)), outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				}
				directions.Add(direction);
				barPoints.Add(this.CornerBarPoint(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], this.section.Inertia + tieDiameter, 0.0, diameter, mandrel, false, out direction));
				directions.Add(direction);
				RCADPoint innerPoint = null;
				if (this.section.Orientation == StepKind.Single)
				{
					innerPoint = this.OffsetIntersection(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 2)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 3)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 3)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 4)), tieDiameter, tieDiameter, diameter, false, false, out direction);
				}
				else
				{
					innerPoint = this.OffsetIntersection(new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 2)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[0].PrimaryCurve, 3)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 4)), new RCADPoint(vectorOps.GetPoint(this.result.Parts[1].PrimaryCurve, 5)), tieDiameter, tieDiameter, diameter, false, false, out direction);
				}
				barPoints.Add(innerPoint);
				directions.Add(direction);
				List<RCADPoint> added = null;
				int acrossCount = this.section.LayerIndices[1];
				int acrossFirst = 0;
				int acrossSecond = 0;
				if (acrossCount == 3)
				{
					acrossFirst = 2;
					acrossSecond = 2;
				}
				else
				{
					acrossFirst = (int)Math.Round(this.Distance(barPoints[0], barPoints[5]) / this.Distance(barPoints[0], barPoints[3]) * (double)acrossCount + 0.49999);
					// If the rounded first run takes the whole count, it is cut by one so the
					// second run keeps at least its 2 end bars. For example, acrossCount 4 with
					// ratio 0.9 gives 3.6 → 4 → 3, and the second run gets 4−3+1 = 2.
					if (acrossFirst == acrossCount)
					{
						acrossFirst = acrossCount - 1;
					}
					if (acrossFirst < 2)
					{
						acrossFirst = 2;
					}
					acrossSecond = acrossCount - acrossFirst + 1;
				}
				if (acrossFirst > 2)
				{
					int segmentCount = acrossFirst;
					added = this.DistributeBars(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], barPoints[5], barPoints[0], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], barPoints[1], barPoints[7], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				if (acrossSecond > 2)
				{
					int segmentCount = acrossSecond;
					added = this.DistributeBars(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], barPoints[3], barPoints[5], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], barPoints[6], barPoints[4], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				int alongCount = this.section.LayerIndices[0];
				int alongFirst = 0;
				int alongSecond = 0;
				// A count of 3 is split 2 and 2 with one shared bar, the same result the general
				// formula gives when the ratio rounds to 2.
				if (alongCount == 3)
				{
					alongFirst = 2;
					alongSecond = 2;
				}
				else
				{
					alongFirst = (int)Math.Round(this.Distance(barPoints[6], barPoints[7]) / this.Distance(barPoints[6], barPoints[5]) * (double)alongCount + 0.49999);
					if (alongFirst == alongCount)
					{
						alongFirst = alongCount - 1;
					}
					if (alongFirst < 2)
					{
						alongFirst = 2;
					}
					alongSecond = alongCount - alongFirst + 1;
				}
				if (alongFirst > 2)
				{
					int segmentCount = alongFirst;
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 3, outline.Count)], outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], barPoints[7], barPoints[6], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.StartIndex], barPoints[4], barPoints[2], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				if (alongSecond > 2)
				{
					int segmentCount = alongSecond;
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 1, outline.Count)], outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], barPoints[0], barPoints[1], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
					added = this.DistributeBars(outline[this.WrapIndex(this.StartIndex, 5, outline.Count)], outline[this.StartIndex], barPoints[2], barPoints[3], this.section.Inertia, tieDiameter, diameter, mandrel, segmentCount, false, true, out direction);
					barPoints.AddRange(added);
					for (int i = 0; i < added.Count; i++)
					{
						directions.Add(direction);
					}
				}
				barCount = barPoints.Count;
				break;
			}
			}
			this.CreateLongitudinalBars(this.ToCoordinates(barPoints), this.ToComponents(directions), barCount);
		}

		/// <summary>
		/// Turns each placed bar position into shape data in result.Nodes, and also into
		/// result.Edges when the shape is Spliced. Every bar starts at the Z of outline point 1. By
		/// default it rises to base + ShearModulus − InertiaY. Familly runs to base + ShearModulus
		/// + CoverDepth. Language makes a four-point bent bar, and Spliced adds a second short bar
		/// beside each main bar.
		/// </summary>
		private void CreateLongitudinalBars(double[] coordinates, double[] directionValues, int count)
		{
			bool hasSplices = false;
			double baseLevel = vectorOps.GetZ(this.section.StrainValues, 1);
			double topLevel = vectorOps.GetZ(this.section.StrainValues, 1) + this.section.ShearModulus - this.section.InertiaY;
			double spliceBottom = 0.0;
			double spliceTop = 0.0;
			double bendLevel = 0.0;
			double kinkLevel = 0.0;
			double[] splicePoint = null;
			double[] shapePoints = new double[6];
			switch (this.section.Shape)
			{
			case RoleKind.Familly:
				topLevel = vectorOps.GetZ(this.section.StrainValues, 1) + this.section.ShearModulus + this.section.CoverDepth;
				break;
			case RoleKind.Spliced:
			{
				hasSplices = true;
				// The splice bar is 2·CoverDepth long and centred on base + ShearModulus. For
				// example, CoverDepth 400 and base + ShearModulus 3000 give a span from 2600 to
				// 3400.
				spliceBottom = vectorOps.GetZ(this.section.StrainValues, 1) + this.section.ShearModulus - this.section.CoverDepth;
				spliceTop = spliceBottom + 2.0 * this.section.CoverDepth;
				break;
			}
			case RoleKind.Language:
				shapePoints = new double[12];
				bendLevel = vectorOps.GetZ(this.section.StrainValues, 1) + this.section.ShearModulus - this.section.Spacing;
				kinkLevel = vectorOps.GetZ(this.section.StrainValues, 1) + this.section.ShearModulus - this.section.Width;
				topLevel = vectorOps.GetZ(this.section.StrainValues, 1) + this.section.ShearModulus + this.section.CoverDepth;
				break;
			}
			// EdgeCount is 0 and Edges is null without splices. ComputeReinfAreas bounds its edge
			// loop by EdgeCount.
			this.result.NodeCount = count;
			this.result.Nodes = new PointPattern[this.result.NodeCount];
			this.result.EdgeCount = (hasSplices ? count : 0);
			this.result.Edges = (hasSplices ? new PointPattern[this.result.EdgeCount] : null);
			for (int i = 0; i < count; i++)
			{
				vectorOps.SetPoint(shapePoints, 1, vectorOps.GetX(coordinates, i + 1), vectorOps.GetY(coordinates, i + 1), baseLevel);
				RCADVector direction = new RCADVector(vectorOps.GetPoint(directionValues, i + 1));
				RCADVector normal = new RCADVector(vectorOps.GetPoint(directionValues, i + 1));
				int pointCount = 2;
				// Language bars run up from the base to kinkLevel, move sideways at bendLevel
				// along the bar's direction, then run straight up to topLevel. The sideways offset
				// is Height for circular sections or axis-aligned directions, and Height·√2
				// otherwise. For a 45° direction with Height 50, the offset is 70.71 long and
				// moves the bar 50 in both X and Y.
				if (this.section.Shape == RoleKind.Language)
				{
					vectorOps.SetPoint(shapePoints, 2, vectorOps.GetX(coordinates, i + 1), vectorOps.GetY(coordinates, i + 1), kinkLevel);
					RCADVector offset = direction.Unitary;
					if (this.section.SectionType == REX.Common.Geometry.REXSectionType.Circular || Math.Abs(Math.Abs(offset.X) - 1.0) < 0.001 || Math.Abs(Math.Abs(offset.Y) - 1.0) < 0.001)
					{
						offset *= this.section.Height;
					}
					else
					{
						offset *= Math.Sqrt(2.0 * Math.Pow(this.section.Height, 2.0));
					}
					RCADPoint bendPoint = new RCADPoint(vectorOps.GetX(coordinates, i + 1), vectorOps.GetY(coordinates, i + 1), bendLevel);
					bendPoint += offset;
					vectorOps.SetPoint(shapePoints, 3, bendPoint.X, bendPoint.Y, bendPoint.Z);
					vectorOps.SetPoint(shapePoints, 4, vectorOps.GetX(shapePoints, 3), vectorOps.GetY(shapePoints, 3), topLevel);
					pointCount = 4;
				}
				else
				{
					vectorOps.SetPoint(shapePoints, 2, vectorOps.GetX(coordinates, i + 1), vectorOps.GetY(coordinates, i + 1), topLevel);
				}
				// All bar properties come from Segments[RowCount], and RowCount is also passed as
				// the bar's own index. The shape data is taken before points 1 and 2 are
				// overwritten for the splice bar below.
				RebarShape2 shape = new RebarShape2(shapePoints, normal.ToArray(), direction.ToArray(), direction.ToArray(), pointCount, this.barLayout.Segments[this.section.RowCount].Precision, this.barLayout.Segments[this.section.RowCount].Order, this.barLayout.Segments[this.section.RowCount].LowerBound, this.barLayout.Segments[this.section.RowCount].Name, this.barLayout.Segments[this.section.RowCount].Tolerance, this.barLayout.Segments[this.section.RowCount].UpperBound, this.section.RowCount, this.barLayout.Segments[this.section.RowCount].Scale, this.barLayout.Segments[this.section.RowCount].Weight);
				this.result.Nodes[i] = shape.GetShapeData();
				if (hasSplices)
				{
					// The splice bar is moved along the bar's direction by half the sum of the
					// main and splice LowerBound values. For example, 20 and 16 give 18. The
					// splice bar takes its properties from Segments[ColumnCount].
					splicePoint = angleMath.Add(vectorOps.GetPoint(shapePoints, 1), angleMath.Scale(direction.ToArray(), 0.5 * (this.barLayout.Segments[this.section.RowCount].LowerBound + this.barLayout.Segments[this.section.ColumnCount].LowerBound)));
					vectorOps.SetPoint(shapePoints, 1, vectorOps.GetX(splicePoint, 1), vectorOps.GetY(splicePoint, 1), spliceBottom);
					vectorOps.SetPoint(shapePoints, 2, vectorOps.GetX(splicePoint, 1), vectorOps.GetY(splicePoint, 1), spliceTop);
					shape = new RebarShape2(shapePoints, normal.ToArray(), direction.ToArray(), direction.ToArray(), 2, this.barLayout.Segments[this.section.ColumnCount].Precision, this.barLayout.Segments[this.section.ColumnCount].Order, this.barLayout.Segments[this.section.ColumnCount].LowerBound, this.barLayout.Segments[this.section.ColumnCount].Name, this.barLayout.Segments[this.section.ColumnCount].Tolerance, this.barLayout.Segments[this.section.ColumnCount].UpperBound, this.section.ColumnCount, this.barLayout.Segments[this.section.ColumnCount].Scale, this.barLayout.Segments[this.section.ColumnCount].Weight);
					this.result.Edges[i] = shape.GetShapeData();
				}
			}
		}

		/// <summary>
		/// Builds one open circular tie of 43 points. It is centred on ThermalExpansion point 1
		/// with radius ElasticModulus, and every point sits at the centre's Z. The angle starts at
		/// π/2 + overlap and falls by sweep/42 per point. It ends at π/2 − overlap after more than
		/// one full turn, so the two ends lap past each other by 2·overlap.
		/// </summary>
		private void BuildCircularTie()
		{
			this.result.PartCount = 1;
			this.result.Parts = new GeometryState[1];
			int pointCount = 43;
			double overlap = 0.3141592653589793;
			double sweep = 2.0 * Math.PI + 2.0 * overlap;
			double step = sweep / (double)(pointCount - 1);
			double elevation = 0.0;
			double radius = this.section.ElasticModulus;
			double[] points = new double[3 * pointCount];
			double angle = overlap + Math.PI / 2.0;
			for (int i = 0; i < pointCount; i++)
			{
				vectorOps.SetPoint(points, i + 1, vectorOps.GetX(this.section.ThermalExpansion, 1) + radius * Math.Cos(angle), vectorOps.GetY(this.section.ThermalExpansion, 1) + radius * Math.Sin(angle), vectorOps.GetZ(this.section.ThermalExpansion, 1) + elevation);
				angle -= step;
			}
			// Each end point is pushed outward along its end chord by Inertia, so the first and
			// last segments are lengthened by that amount.
			double[] pt = vectorOps.GetPoint(points, 1);
			double[] pt2 = vectorOps.GetPoint(points, 2);
			double[] sz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(pt, pt2));
			double mult = this.section.Inertia;
			sz = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(sz, mult);
			pt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pt, sz);
			vectorOps.SetPoint(points, 1, pt[0], pt[1], pt[2]);
			pt = vectorOps.GetPoint(points, pointCount - 1);
			pt2 = vectorOps.GetPoint(points, pointCount);
			sz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(pt2, pt));
			sz = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(sz, mult);
			pt2 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pt2, sz);
			vectorOps.SetPoint(points, pointCount, pt2[0], pt2[1], pt2[2]);
			this.tieBuilder = new DeformedBars.DeformedBar(points, pointCount, false, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
			// StartPoint is set to (0,0,1) on the built data after GetData returns.
			this.result.Parts[0].StartPoint = new double[]
			{
				0.0,
				0.0,
				1.0
			};
		}

		/// <summary>
		/// Builds one closed tie through every outline vertex in stored order. That is why it must
		/// follow any ReversePolygon call.
		/// </summary>
		private void BuildClosedTie()
		{
			double[] points = new double[this.section.StrainValues.Length];
			this.result.PartCount = 1;
			this.result.Parts = new GeometryState[1];
			for (int i = 0; i < this.section.StrainValues.Length / 3; i++)
			{
				vectorOps.SetPoint(points, i + 1, vectorOps.GetX(this.section.StrainValues, i + 1), vectorOps.GetY(this.section.StrainValues, i + 1), vectorOps.GetZ(this.section.StrainValues, i + 1));
			}
			this.tieBuilder = new DeformedBars.DeformedBar(points, this.section.StrainValues.Length / 3, true, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
		}

		/// <summary>
		/// Builds an open tie that laps over itself. It starts at vertex Indices[0], runs to the
		/// last vertex, then continues from vertex 1 through Indices[0]+1, giving count+2 points.
		/// For count 4 and Indices[0] 2, the path is 2,3,4,1,2,3, so edge 2→3 is covered twice.
		/// </summary>
		private void BuildOpenTie()
		{
			double[] points = new double[this.section.StrainValues.Length + 6];
			this.result.PartCount = 1;
			this.result.Parts = new GeometryState[1];
			int position = 1;
			for (int i = this.section.Indices[0] - 1; i < this.section.StrainValues.Length / 3; i++)
			{
				vectorOps.SetPoint(points, position++, vectorOps.GetX(this.section.StrainValues, i + 1), vectorOps.GetY(this.section.StrainValues, i + 1), vectorOps.GetZ(this.section.StrainValues, i + 1));
			}
			for (int i = 0; i < this.section.Indices[0] + 1; i++)
			{
				vectorOps.SetPoint(points, position++, vectorOps.GetX(this.section.StrainValues, i + 1), vectorOps.GetY(this.section.StrainValues, i + 1), vectorOps.GetZ(this.section.StrainValues, i + 1));
			}
			this.tieBuilder = new DeformedBars.DeformedBar(points, this.section.StrainValues.Length / 3 + 2, false, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
		}

		private void BuildTSectionClosedTies()
		{
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			RCADPointArray tiePoints = new RCADPointArray();
			RCADVector[] edges = new RCADVector[4];
			this.result.PartCount = 2;
			this.result.Parts = new GeometryState[2];
			int index = this.WrapIndex(this.StartIndex, 3, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 4, outline.Count);
			tiePoints.Add(outline[index]);
			// CodeYear and CodeVersion receive absolute outline indices (offsets 5 and 2), which
			// Calculate copies back to the caller's input.
			this.section.CodeYear = this.WrapIndex(this.StartIndex, 5, outline.Count);
			this.section.CodeVersion = this.WrapIndex(this.StartIndex, 2, outline.Count);
			edges[0] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)]);
			edges[1] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)]);
			RCADPoint item = RCADGeom.Intersection(edges[0], edges[1]);
			tiePoints.Add(item);
			edges[2] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
			edges[3] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)]);
			RCADPoint item2 = RCADGeom.Intersection(edges[2], edges[3]);
			tiePoints.Add(item2);
			index = this.WrapIndex(this.StartIndex, 3, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 4, true, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
			tiePoints = new RCADPointArray();
			tiePoints.Add(outline[this.StartIndex]);
			index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 6, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 7, outline.Count);
			tiePoints.Add(outline[index]);
			tiePoints.Add(outline[this.StartIndex]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 4, true, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[1] = this.tieBuilder.GetData();
		}

		/// <summary>
		/// Uses the same two T tie outlines as the closed version, but as open six-point bars that
		/// repeat their first edge to lap. Part 0 is 3, 4, crossing, crossing, 3, 4, and part 1 is
		/// 0, 1, 6, 7, 0, 1. CodeYear and CodeVersion are not set here, so they keep the input's
		/// values.
		/// </summary>
		private void BuildTSectionOpenTies()
		{
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			RCADPointArray tiePoints = new RCADPointArray();
			RCADVector[] edges = new RCADVector[4];
			this.result.PartCount = 2;
			this.result.Parts = new GeometryState[2];
			int index = this.WrapIndex(this.StartIndex, 3, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 4, outline.Count);
			tiePoints.Add(outline[index]);
			edges[0] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)]);
			edges[1] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)]);
			RCADPoint item = RCADGeom.Intersection(edges[0], edges[1]);
			tiePoints.Add(item);
			edges[2] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
			edges[3] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 7, outline.Count)]);
			RCADPoint item2 = RCADGeom.Intersection(edges[2], edges[3]);
			tiePoints.Add(item2);
			index = this.WrapIndex(this.StartIndex, 3, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 4, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 6, false, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
			tiePoints = new RCADPointArray();
			tiePoints.Add(outline[this.StartIndex]);
			index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 6, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 7, outline.Count);
			tiePoints.Add(outline[index]);
			tiePoints.Add(outline[this.StartIndex]);
			index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 6, false, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[1] = this.tieBuilder.GetData();
		}

		private void BuildLSectionClosedTies()
		{
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			RCADPointArray tiePoints = new RCADPointArray();
			this.result.PartCount = 2;
			this.result.Parts = new GeometryState[2];
			int index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 2, outline.Count);
			tiePoints.Add(outline[index]);
			this.section.CodeYear = this.WrapIndex(this.StartIndex, 3, outline.Count);
			RCADVector[] edges = new RCADVector[4];
			edges[0] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
			edges[1] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)]);
			RCADPoint item = RCADGeom.Intersection(edges[0], edges[1]);
			tiePoints.Add(item);
			tiePoints.Add(outline[this.StartIndex]);
			index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 4, true, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
			tiePoints = new RCADPointArray();
			index = this.WrapIndex(this.StartIndex, 5, outline.Count);
			tiePoints.Add(outline[index]);
			tiePoints.Add(outline[this.StartIndex]);
			edges[2] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)]);
			edges[3] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
			RCADPoint item2 = RCADGeom.Intersection(edges[2], edges[3]);
			tiePoints.Add(item2);
			index = this.WrapIndex(this.StartIndex, 4, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 5, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 4, true, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[1] = this.tieBuilder.GetData();
		}

		/// <summary>
		/// Open L ties repeat their first edge to lap. Part 0 is 1, 2, crossing, 0, 1, 2. Part 1 is
		/// 4, 5, 0, crossing, 4, 5, which starts one vertex earlier than the closed part 1.
		/// </summary>
		private void BuildLSectionOpenTies()
		{
			RCADPointArray outline = new RCADPointArray(this.section.StrainValues);
			RCADPointArray tiePoints = new RCADPointArray();
			RCADVector[] edges = new RCADVector[4];
			this.result.PartCount = 2;
			this.result.Parts = new GeometryState[2];
			int index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 2, outline.Count);
			tiePoints.Add(outline[index]);
			edges[0] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 2, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
			edges[1] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 5, outline.Count)]);
			RCADPoint item = RCADGeom.Intersection(edges[0], edges[1]);
			tiePoints.Add(item);
			tiePoints.Add(outline[this.StartIndex]);
			index = this.WrapIndex(this.StartIndex, 1, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 2, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 6, false, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[0] = this.tieBuilder.GetData();
			tiePoints = new RCADPointArray();
			index = this.WrapIndex(this.StartIndex, 4, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 5, outline.Count);
			tiePoints.Add(outline[index]);
			tiePoints.Add(outline[this.StartIndex]);
			edges[2] = new RCADVector(outline[this.StartIndex], outline[this.WrapIndex(this.StartIndex, 1, outline.Count)]);
			edges[3] = new RCADVector(outline[this.WrapIndex(this.StartIndex, 4, outline.Count)], outline[this.WrapIndex(this.StartIndex, 3, outline.Count)]);
			RCADPoint item2 = RCADGeom.Intersection(edges[2], edges[3]);
			tiePoints.Add(item2);
			index = this.WrapIndex(this.StartIndex, 4, outline.Count);
			tiePoints.Add(outline[index]);
			index = this.WrapIndex(this.StartIndex, 5, outline.Count);
			tiePoints.Add(outline[index]);
			this.tieBuilder = new DeformedBars.DeformedBar(tiePoints.ToArray(), 6, false, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
			this.result.Parts[1] = this.tieBuilder.GetData();
		}

		/// <summary>
		/// Sets up a polygon split across the two edges that start at vertices Indices[0] &lt;
		/// Indices[1]. For each edge it stores the edge vector and a point half an edge from its
		/// start vertex. For each part it lists the vertices in order and gives a normal to the
		/// line joining those two points; the normals point opposite ways for the two parts.
		/// cornerSlots name which list entries BuildDoubleTies replaces with offset corner points.
		/// </summary>
		private void PrepareDoubleTies(ref double[][] midpoints, ref double[][] edges, ref double[][] normals, ref int[][] vertexIndices, ref int[][] cornerSlots, int count)
		{
			int[] sizes = new int[]
			{
				count - this.section.Indices[1] + this.section.Indices[0] + 2,
				this.section.Indices[1] - this.section.Indices[0] + 2
			};
			for (int i = 0; i < 2; i++)
			{
				edges[i] = angleMath.Subtract(vectorOps.GetPoint(this.section.StrainValues, this.section.Indices[i]), vectorOps.GetPoint(this.section.StrainValues, (this.section.Indices[i] + 1 > count) ? 1 : (this.section.Indices[i] + 1)));
				midpoints[i] = angleMath.Add(vectorOps.GetPoint(this.section.StrainValues, this.section.Indices[i]), angleMath.Scale(edges[i], 0.5));
				vertexIndices[i] = new int[sizes[i]];
				// Walk example with count 6 and Indices (2,4), DoubleClosed. Part 0 lists
				// 2,3,4,5,6,1 with slots 2 and 3, and part 1 lists 2,3,4,5 with slots 1 and 4.
				// With Review, part 0 starts at Indices[1], listing 4,5,6,1,2,3 with slots 6 and
				// 1.
				int vertex = (this.section.Orientation == StepKind.DoubleClosed) ? this.section.Indices[0] : this.section.Indices[1 - i];
				for (int j = 0; j < sizes[i]; j++)
				{
					vertexIndices[i][j] = vertex;
					// Reaching the vertex after this part's cut edge jumps the walk to the start
					// of the other cut edge, skipping the vertices that belong to the other part.
					if (vertex == this.section.Indices[i] + 1)
					{
						vertex = this.section.Indices[1 - i] - 1;
					}
					vertex++;
					if (vertex > count)
					{
						vertex = 1;
					}
				}
			}
			for (int j = 0; j < 2; j++)
			{
				normals[j] = angleMath.Perpendicular2D(angleMath.Subtract(midpoints[1 - j], midpoints[j]));
			}
			cornerSlots[0] = ((this.section.Orientation != StepKind.DoubleClosed) ? new int[]
			{
				vertexIndices[0].Length,
				1
			} : new int[]
			{
				2,
				3
			});
			cornerSlots[1] = new int[]
			{
				1,
				vertexIndices[1].Length
			};
		}

		/// <summary>
		/// Builds the two ties of a polygon split across two of its edges. It does nothing more
		/// when Indices does not hold exactly two entries or the two edges are adjacent; PartCount
		/// is then still 2 with default parts. All tie points are placed at Z 0, whatever the
		/// outline's Z.
		/// </summary>
		private void BuildDoubleTies()
		{
			double[][] midpoints = new double[2][];
			double[][] edges = new double[2][];
			double[][] normals = new double[2][];
			double[] tiePoints = null;
			int count = this.section.StrainValues.Length / 3;
			int[][] vertexIndices = new int[2][];
			int[][] cornerSlots = new int[2][];
			this.result.PartCount = 2;
			this.result.Parts = new GeometryState[2];
			if (this.section.Indices.Length != 2)
			{
				return;
			}
			if (Math.Abs(this.section.Indices[0] - this.section.Indices[1]) < 2)
			{
				return;
			}
			// Indices are put in ascending order in the stored section, because the sizes and walk
			// in PrepareDoubleTies assume Indices[0] < Indices[1].
			if (this.section.Indices[1] < this.section.Indices[0])
			{
				vectorOps.ReverseInts(ref this.section.Indices);
			}
			this.PrepareDoubleTies(ref midpoints, ref edges, ref normals, ref vertexIndices, ref cornerSlots, count);
			// The corner points are kept this far from the cutting line: half ShearArea, plus half
			// the tie LowerBound, plus Inertia.
			double offset = 0.5 * this.section.ShearArea + 0.5 * this.barLayout.Segments[this.section.Priority].LowerBound + this.section.Inertia;
			for (int i = 0; i < 2; i++)
			{
				double level = 0.0;
				tiePoints = new double[3 * vertexIndices[i].Length];
				for (int j = 0; j < vertexIndices[i].Length; j++)
				{
					vectorOps.SetPoint(tiePoints, j + 1, vectorOps.GetX(this.section.StrainValues, vertexIndices[i][j]), vectorOps.GetY(this.section.StrainValues, vertexIndices[i][j]), level);
				}
				for (int j = 0; j < 2; j++)
				{
					// Moving along edge j by offset/cos(angle) gives a normal distance of exactly
					// offset from the cut. An edge square to the cut moves by offset, and one at
					// 60° moves by 2·offset. Edges within about 89.4° of the normal (|cos| ≤ 0.01)
					// keep the original vertex in that slot.
					double angle = angleMath.AngleBetween(normals[i], edges[j]);
					if (Math.Abs(Math.Cos(angle)) > 0.01)
					{
						double[] corner = angleMath.Add(midpoints[j], angleMath.Scale(angleMath.Normalize(edges[j]), offset / Math.Cos(angle)));
						vectorOps.SetPoint(tiePoints, cornerSlots[i][j], vectorOps.GetX(corner, 1), vectorOps.GetY(corner, 1), level);
					}
				}
				// The tie is closed only for DoubleClosed, and Review ties stay open.
				this.tieBuilder = new DeformedBars.DeformedBar(tiePoints, tiePoints.Length / 3, this.section.Orientation == StepKind.DoubleClosed, this.barLayout.Segments[this.section.Priority].LowerBound, this.barLayout.Segments[this.section.Priority].Name, this.section.Inertia, this.barLayout.Segments[this.section.Priority].Tolerance, this.barLayout.Segments[this.section.Priority].UpperBound, this.barLayout.Segments[this.section.Priority].Precision, this.barLayout.Segments[this.section.Priority].Order, this.section.Priority, this.barLayout.Segments[this.section.Priority].Scale, this.barLayout.Segments[this.section.Priority].Weight);
				this.result.Parts[i] = this.tieBuilder.GetData();
			}
		}

		/// <summary>
		/// Null points give 0, so callers that divide by a distance need both points present.
		/// </summary>
		private double Distance(RCADPoint from, RCADPoint to)
		{
			if (from == null || to == null)
			{
				return 0.0;
			}
			RCADVector vector = new RCADVector(from, to);
			return vector.Length;
		}

		/// <summary>
		/// Wraps an offset from start into 0..count−1 and accepts negative offsets. For example,
		/// start 0, offset −1, count 6 gives −1 % 6 = −1, and adding 6 gives 5. count must be
		/// positive, because % by zero throws.
		/// </summary>
		private int WrapIndex(int start, int offset, int count)
		{
			int index = start + offset;
			index %= count;
			if (index < 0)
			{
				index += count;
			}
			return index;
		}

		/// <summary>
		/// Places a bar inside a corner and returns the unit bisector as its direction. Both edges
		/// are shifted by offset toward the inside of the corner, and the bar is pushed along the
		/// bisector from where the shifted edges meet. With mandrel 0 and a 90° corner, a diameter
		/// 20 bar goes 10/sin45° = 14.14 along, which is 10 from each shifted edge. With mandrel 40
		/// it goes 40·(1−0.7071)/1.4142 + 10 = 18.28. It returns null when any point is null or
		/// offset ≤ 0.
		/// </summary>
		private RCADPoint CornerBarPoint(RCADPoint corner, RCADPoint previous, RCADPoint next, double offset, double extra, double diameter, double mandrel, bool flip, out RCADVector bisectorDirection)
		{
			if (corner != null && previous != null && next != null && offset > 0.0)
			{
				// When Mirrored is set, the neighbours are swapped so the same call handles the
				// outline's mirror image.
				if (this.Mirrored)
				{
					RCADPoint swap = new RCADPoint(previous);
					previous = new RCADPoint(next);
					next = new RCADPoint(swap);
				}
				RCADVector toPrevious = new RCADVector(corner, previous).Unitary;
				RCADVector toNext = new RCADVector(corner, next).Unitary;
				RCADVector bisector = new RCADVector(angleMath.Normalize(angleMath.Add(toPrevious.ToArray(), toNext.ToArray())));
				bisectorDirection = bisector.Unitary;
				RCADVector previousOffset = new RCADVector(corner, previous).Normal.Unitary * offset;
				// Each edge normal is turned to the side nearer the other edge, which is inside
				// the corner. flip then reverses both normals together.
				if (angleMath.AngleBetween(toNext.ToArray(), previousOffset.ToArray()) > angleMath.AngleBetween(toNext.ToArray(), (-previousOffset).ToArray()))
				{
					previousOffset = -previousOffset;
				}
				if (flip)
				{
					previousOffset = -previousOffset;
				}
				RCADPoint shiftedPrevious = previous + previousOffset;
				RCADVector nextOffset = new RCADVector(corner, next).Normal.Unitary * offset;
				if (angleMath.AngleBetween(toPrevious.ToArray(), nextOffset.ToArray()) > angleMath.AngleBetween(toPrevious.ToArray(), (-nextOffset).ToArray()))
				{
					nextOffset = -nextOffset;
				}
				if (flip)
				{
					nextOffset = -nextOffset;
				}
				RCADPoint shiftedNext = next + nextOffset;
				RCADLine previousLine = toPrevious.ToLine();
				previousLine.MoveTo(shiftedPrevious);
				RCADLine nextLine = toNext.ToLine();
				nextLine.MoveTo(shiftedNext);
				RCADPoint intersection = RCADGeom.Intersection(previousLine, nextLine);
				double halfSine = Math.Sin(angleMath.AngleBetween(toPrevious.ToArray(), toNext.ToArray()) / 2.0);
				double distance = 0.0;
				// If the two edges are nearly parallel, the bend term is skipped. A zero bisector
				// is replaced by the reverse of toPrevious so the bar still moves off the corner.
				if (Math.Abs(halfSine) < 0.001)
				{
					if (angleMath.Magnitude(bisector.ToArray()) == 0.0)
					{
						bisector = new RCADVector(angleMath.Scale(toPrevious.ToArray(), -1.0));
					}
					distance += extra / 2.0;
				}
				else
				{
					distance += (extra + mandrel * (1.0 - halfSine)) / (2.0 * halfSine);
				}
				distance += (extra + diameter) / 2.0 / ((mandrel == 0.0) ? halfSine : 1.0);
				bisector *= distance;
				return intersection + bisector;
			}
			bisectorDirection = null;
			return null;
		}

		/// <summary>
		/// Returns count−2 evenly spaced bars between first and last. First and last are projected
		/// onto the face line lineStart→lineEnd, the span is cut into count−1 steps, and each
		/// interior point is moved off the face by cover + tieDiameter + diameter/2. For example, a
		/// 600 span with count 4 gives bars at 200 and 400. Every caller here passes skipEnds true
		/// with count &gt; 2. It returns null for a null point or a negative size.
		/// </summary>
		private List<RCADPoint> DistributeBars(RCADPoint lineStart, RCADPoint lineEnd, RCADPoint first, RCADPoint last, double cover, double tieDiameter, double diameter, double mandrel, int count, bool flip, bool skipEnds, out RCADVector normal)
		{
			if (lineStart != null && lineEnd != null && first != null && last != null && cover >= 0.0 && tieDiameter >= 0.0 && diameter >= 0.0 && mandrel >= 0.0)
			{
				List<RCADPoint> list = new List<RCADPoint>();
				if (this.Mirrored)
				{
					flip = !flip;
				}
				RCADVector line = new RCADVector(lineStart, lineEnd);
				RCADPoint projectedFirst = line.Project(first);
				RCADPoint projectedLast = line.Project(last);
				RCADVector span = new RCADVector(projectedFirst, projectedLast);
				RCADVector inward = span.Normal.Unitary;
				if (flip)
				{
					inward = -inward;
				}
				inward *= cover + tieDiameter + 0.5 * diameter;
				// The returned normal is the unflipped unit span normal, so it ignores flip and
				// Mirrored, while the shift above follows them.
				normal = span.Normal.Unitary;
				double length = span.Length / (double)(count - 1);
				RCADVector step = span.Unitary * length;
				RCADPoint current = new RCADPoint(projectedFirst);
				if (!skipEnds)
				{
					list.Add(first);
				}
				for (int j = 0; j < count - 2; j++)
				{
					current += step;
					list.Add(current + inward);
				}
				if (!skipEnds)
				{
					list.Add(last);
				}
				return list;
			}
			normal = null;
			return null;
		}

		private RCADPoint OffsetIntersection(RCADPoint firstStart, RCADPoint firstEnd, RCADPoint secondStart, RCADPoint secondEnd, double firstDiameter, double secondDiameter, double barDiameter, bool flipFirst, bool flipSecond, out RCADVector direction)
		{
			if (firstStart != null && firstEnd != null && secondStart != null && secondEnd != null && firstDiameter > 0.0 && secondDiameter > 0.0 && barDiameter > 0.0)
			{
				if (this.Mirrored)
				{
					flipFirst = !flipFirst;
					flipSecond = !flipSecond;
				}
				RCADVector firstLineVector = new RCADVector(firstStart, firstEnd);
				RCADVector secondLineVector = new RCADVector(secondStart, secondEnd);
				RCADVector firstOffset = firstLineVector.Normal.Unitary * 0.5 * (firstDiameter + barDiameter);
				if (flipFirst)
				{
					firstOffset = -firstOffset;
				}
				RCADVector secondOffset = secondLineVector.Normal.Unitary * 0.5 * (secondDiameter + barDiameter);
				if (flipSecond)
				{
					secondOffset = -secondOffset;
				}
				RCADPoint firstPoint = firstStart + firstOffset;
				RCADLine firstLine = firstLineVector.ToLine();
				firstLine.MoveTo(firstPoint);
				RCADPoint secondPoint = secondStart + secondOffset;
				RCADLine secondLine = secondLineVector.ToLine();
				secondLine.MoveTo(secondPoint);
				direction = firstOffset + secondOffset;
				return RCADGeom.Intersection(firstLine, secondLine);
			}
			direction = null;
			return null;
		}

		/// <summary>
		/// Working copy of the input section. ReversePolygon, FindStartIndex, BuildDoubleTies and
		/// the tie builders may rewrite StrainValues, LayerIndices, Indices, CodeYear and
		/// CodeVersion here.
		/// </summary>
		private Sections.SectionData section;

		/// <summary>
		/// Its segments are chosen by section fields. Segments[Priority] describes the ties,
		/// Segments[RowCount] the main longitudinal bars, and Segments[ColumnCount] the splice
		/// bars.
		/// </summary>
		private RebarData.BarLayout barLayout;

		/// <summary>
		/// Built up across the steps of one Calculate. Tie builders set the parts, BuildZones sets
		/// the cells, and CreateLongitudinalBars sets the nodes and edges.
		/// </summary>
		private SectionModels.SectionData result;

		/// <summary>
		/// These static helpers are shared by every instance of the builder.
		/// </summary>
		private static VectorOps vectorOps = new VectorOps();

		private static Geometry.AngleMath angleMath = new Geometry.AngleMath();

		private static SectionSolving.SectionSolver solver = new SectionSolving.SectionSolver();

		/// <summary>
		/// Each tie builder replaces this, so after a build it holds the last tie part made.
		/// </summary>
		private DeformedBars.DeformedBar tieBuilder;

		private ZoneLayout zoneLayout;

		/// <summary>
		/// Outline index where the StressPoints edge run starts. All T and L corner lookups are
		/// offsets from it through WrapIndex.
		/// </summary>
		public int StartIndex;

		/// <summary>
		/// True when FindStartIndex matched only after reversing the outline and replaced
		/// StrainValues with the reversed points.
		/// </summary>
		public bool IsReversed;

		/// <summary>
		/// Set from outside this class. When true, CornerBarPoint swaps neighbours, and
		/// DistributeBars and OffsetIntersection invert their flip flags.
		/// </summary>
		public bool Mirrored;
	}
}

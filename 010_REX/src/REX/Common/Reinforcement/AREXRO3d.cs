/*
 * Builds a reinforced-concrete model inside one RO3dDataLib manager. AREXRO3d creates that manager
 * and hands the same instance to four writers, so the bodies, elements, axes, level marks and
 * rebar they append all land in one data set. Solid ids returned by SolidBuilder can be attached
 * by ElementWriter.AppendSolidBodies to an element from TryAppendElement, and AxisCoteWriter and
 * RebarWriter then write symbols and reinforcement into that element. Apart from
 * SetShapeCoordSystem, the public and internal writing methods catch any exception and return
 * false instead of throwing. Anything appended before the failure stays in the manager.
 */
using System;
using System.Collections.Generic;

using Rcad.Common;
using Rcad.Common.Reinforcement;

namespace REX.Common.Reinforcement
{
	using Math = System.Math;

	public class AREXRO3d
	{
		// ----------------------------------------------------------------------
		public AREXRO3d()
		{
			// The one manager created here is shared by every writer below, so they all read and
			// append to the same element and body collections.
			this._Mng = new RO3dDataLib.RO3dMngrClass();
			this._BodyManager = new SolidBuilder(this._Mng);
			this._ElementManager = new ElementWriter(this._Mng);
			this._ReinfManager = new RebarWriter(this._Mng);
            this._Utilities = new AxisCoteWriter(this._Mng);
		}
		// ----------------------------------------------------------------------
		private RO3dDataLib.RO3dMngr _Mng;
		private SolidBuilder _BodyManager;
		private ElementWriter _ElementManager;
		private RebarWriter _ReinfManager;
		private AxisCoteWriter _Utilities;
		// ----------------------------------------------------------------------
		public RO3dDataLib.RO3dMngr Manager
		{
			// Exposes the shared manager so callers can reach everything the writers have
			// appended.
			get { return this._Mng; }
		}
		// ----------------------------------------------------------------------
		internal SolidBuilder GetSolidBuilder()
		{
			return this._BodyManager;
		}
		// ----------------------------------------------------------------------
		internal ElementWriter GetElementWriter()
		{
			return this._ElementManager;
		}
		// ----------------------------------------------------------------------
		internal RebarWriter GetRebarWriter()
		{
			return this._ReinfManager;
		}
		// ----------------------------------------------------------------------
        internal AxisCoteWriter GetAxisWriter()
        {
            return this._Utilities;
        }
		// ----------------------------------------------------------------------
		internal class AxisCoteWriter
		{
            RO3dDataLib.RO3dMngr _Mng;
			// ------------------------------------------------------------------
            public AxisCoteWriter(RO3dDataLib.RO3dMngr mngr)
			{
                this._Mng = mngr;
			}
			// ------------------------------------------------------------------
			internal bool CreateAxis(RO3dDataLib.IRO3dElement element, RCADPoint startPoint, RCADPoint endPoint, string name)
			{
				try
				{
					// The axis is appended to the element's symbol list before its name and
					// segment are set, so an exception later still leaves a partly filled axis in
					// place.
					RO3dDataLib.IRO3dAxis axis = element.Symbols.Axises.Append();
					axis.AppendName(name);
					ROGeLib.ROGeSingleLineSegment3d seg = axis.AssignLineSegment();
					ROGeLib.ROGePoint3d fp = new ROGeLib.ROGePoint3dClass();
					fp.SetXYZ(startPoint.X, startPoint.Y, startPoint.Z);
					seg.FirstPoint = fp;
					fp.SetXYZ(endPoint.X, endPoint.Y, endPoint.Z);
					seg.LastPoint = fp;
					return true;
				}
				catch
				{
					// Any exception from the library is swallowed, and the method reports it only
					// as false.
					return false;
				}
			}
			// ------------------------------------------------------------------
			internal bool CreateCotes(RO3dDataLib.IRO3dElement element, double bPlaneLevel, RCADPointArray vertices, RO3dDataLib.EROCoteType[] apCoteTypes)
			{
				try
				{
					// Each vertex needs exactly one cote type at the same index; a length mismatch
					// returns false before anything is appended.
					if (vertices.Count != apCoteTypes.Length)
					{
						return false;
					}
					// With zero vertices nothing is appended, vertices[0] is never read, and the
					// method returns true.
					for (int i = 0; i < vertices.Count; i++)
					{
						RO3dDataLib.IRO3dCote coteItem = element.Symbols.Cotes.Append();
						coteItem.Z = vertices[i].Z;
						coteItem.type = apCoteTypes[i];
						RO3dDataLib.IRO3dCoteItem coteText = coteItem.Append();
						// Levels are measured from the first vertex and shifted by bPlaneLevel;
						// for example, bPlaneLevel 0 with vertex Z values 10 and 13 gives levels 0
						// and 3.
						coteText.Level = bPlaneLevel + vertices[i].Z - vertices[0].Z;
					}
					return true;
				}
				catch
				{
					return false;
				}
			}
		}

		// ----------------------------------------------------------------------
		internal class ElementWriter
		{
			private RO3dDataLib.RO3dMngr _Mng;
			// ------------------------------------------------------------------
			public ElementWriter(RO3dDataLib.RO3dMngr mngr)
			{
				this._Mng = mngr;
			}
			// ------------------------------------------------------------------
			public bool TryAppendElement(RO3dDataLib.EROElementType type, string name, int iMultiplier, out RO3dDataLib.IRO3dElement element)
			{
				element = null;
				try
				{
					// The element is added to the manager first and then typed, named and given
					// its multiplier, so a failure in those steps returns false while the appended
					// element remains and is still handed back in the out parameter.
					element = this._Mng.Elements.Append();
					element.ElementType = type;
					// A null name makes NormalizeElementName throw, which lands in the catch below
					// and returns false.
					element.ElementName = NormalizeElementName(name);
					element.ElementMultiplier = iMultiplier;
					return (null != element);
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			private string NormalizeElementName(string name)
			{
				string normalizedName = name;
				// A double quote becomes two apostrophes and a backtick becomes one apostrophe;
				// each character in the list below becomes an underscore, so "A/B:1" becomes
				// "A_B_1".
				normalizedName = normalizedName.Replace("\"", "''");
				normalizedName = normalizedName.Replace("`", "'");
                const string invalidCharacters = @"<>/\:;?*|,=~@#$";
                for (int i = 0; i < invalidCharacters.Length; i++)
                {
                    normalizedName = normalizedName.Replace(invalidCharacters[i], '_');
                }
				return normalizedName;
			}
			// ------------------------------------------------------------------
			public bool AppendSolidBodies(RO3dDataLib.IRO3dElement element, RO3dDataLib.IROId[] mainBodies, RO3dDataLib.IROId[] adjoiningBodies)
			{
				try
				{
					// Either array may be null and is then skipped; each id is copied into a newly
					// appended slot, main bodies first and adjoining bodies second.
					if (mainBodies != null)
					{
						for (int i = 0; i < mainBodies.Length; i++)
						{
							element.Solid.MainBodies.Append().CopyFrom(mainBodies[i]);
						}
					}

					if (adjoiningBodies != null)
					{
						for (int i = 0; i < adjoiningBodies.Length; i++)
						{
							element.Solid.AdjoiningBodies.Append().CopyFrom(adjoiningBodies[i]);
						}
					}

					return true;
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool AppendSolidSection(RO3dDataLib.IRO3dElement element, RCADPoint begPoint, RCADPoint endPoint, double[] adSectDist, double[] adSectWidth)
			{
				try
				{
					// The section path is a new line segment running from begPoint to endPoint,
					// and it is assigned to the section before any items are added.
					ROGeLib.ROGeSingleLineSegment3d seg = new ROGeLib.ROGeSingleLineSegment3dClass();
					seg.FirstPoint.SetXYZ(begPoint.X, begPoint.Y, begPoint.Z);
					seg.LastPoint.SetXYZ(endPoint.X, endPoint.Y, endPoint.Z);

					RO3dDataLib.IRO3dSolidSection solidSection = element.Solid.Sections.Append();
					solidSection.SolidDefinitionPath = seg;

					// The number of items follows adSectDist; adSectWidth must be at least as
					// long, otherwise an index exception returns false and the items already added
					// are kept.
					for (int itemIndx = 0; itemIndx < adSectDist.Length; itemIndx++)
					{
						RO3dDataLib.IRO3dSolidSectionItem sectionItem = solidSection.Append();
						sectionItem.SectionPointDistance = adSectDist[itemIndx];
						sectionItem.SectionDepth = adSectWidth[itemIndx];
					}

					return true;
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			internal void SetShapeCoordSystem(RO3dDataLib.IRO3dReItem item, RCADPoint origin, RCADVector[] axis)
			{
				// Expects axis[0], axis[1] and axis[2] as the x, y and z directions; there is no
				// try block, so a short array or library error reaches the caller.
				ROGeLib.ROGePoint3d o = new ROGeLib.ROGePoint3dClass();
				o.SetXYZ(origin.X, origin.Y, origin.Z);
				ROGeLib.ROGeVector3d x = new ROGeLib.ROGeVector3dClass();
				ROGeLib.ROGeVector3d y = new ROGeLib.ROGeVector3dClass();
				ROGeLib.ROGeVector3d z = new ROGeLib.ROGeVector3dClass();
				x.SetXYZ(axis[0].X, axis[0].Y, axis[0].Z);
				y.SetXYZ(axis[1].X, axis[1].Y, axis[1].Z);
				z.SetXYZ(axis[2].X, axis[2].Y, axis[2].Z);
				item.ShapeLCSMatrix.SetCoordSystem(o, x, y, z);
			}
		}

		// ----------------------------------------------------------------------
		internal class RebarWriter
		{
			private RO3dDataLib.RO3dMngr _Mng;
			// ------------------------------------------------------------------
			public RebarWriter(RO3dDataLib.RO3dMngr mngr)
			{
				this._Mng = mngr;
			}
            // ------------------------------------------------------------------
            public bool AddBarShape(RO3dDataLib.IRO3dElement element, AREXRO3dShapeData[] aDrawingData, string sSteel, double iDiam, bool isAnchorage, bool isAnchorage2, bool isAnchorage3, out int barIndex)
            {
                RO3dDataLib.IRO3dReBar bar = null;
                // Same as AddBarShapeSegments, but the created bar object is not returned.
                return AddBarShapeSegments(element, aDrawingData, sSteel, iDiam, isAnchorage, isAnchorage2, isAnchorage3, out barIndex, out bar);
            }
			// ------------------------------------------------------------------
			public bool AddBarShapeSegments(RO3dDataLib.IRO3dElement element, AREXRO3dShapeData[] aDrawingData, string sSteel, double iDiam, bool isAnchorage, bool isAnchorage2, bool isAnchorage3, out int barIndex, out RO3dDataLib.IRO3dReBar bar)
			{
				barIndex = 0;
				bar = null;
				try
				{
					bar = element.Reinforcement.Shapes.AppendBar();
					// barIndex is the index the library gives the newly appended bar, so callers
					// can refer to this shape later.
					barIndex = bar.GetIndex();
					RO3dDataLib.IRO3dReShapeSegments shapeGeometry = bar.AssignSegments();
					RCADPointArray pntArr = null;
					RO3dDataLib.IRO3dReShapeLineSegment linseg;
					RO3dDataLib.IRO3dReShapeArcSegment arcseg;
					RO3dDataLib.IRO3dReShapeCircle circleseg;
					// Each entry adds one segment, with its start given as points: a Segment reads
					// Points[0], an Arc reads Points[0..1], and a Circle reads Points[0..2].
					// Entries of any other SegType are skipped.
					for (int indx = 0; indx < aDrawingData.Length; indx++)
					{
						pntArr = aDrawingData[indx].Points;
						if (aDrawingData[indx].SegType == AREXRO3dSegment.Segment)
						{
							linseg = shapeGeometry.AppendLineSegment();
							if (null != linseg)
							{
								linseg.Segment.FirstPoint.SetXYZ(pntArr[0].X, pntArr[0].Y, pntArr[0].Z);
							}
						}
						else if (aDrawingData[indx].SegType == AREXRO3dSegment.Arc)
						{
							arcseg = shapeGeometry.AppendArcSegment();
							if (null != arcseg)
							{
								arcseg.Segment.FirstPoint.SetXYZ(pntArr[0].X, pntArr[0].Y, pntArr[0].Z);
								arcseg.Segment.SecondPoint.SetXYZ(pntArr[1].X, pntArr[1].Y, pntArr[1].Z);
							}
						}
						else if (aDrawingData[indx].SegType == AREXRO3dSegment.Circle)
						{
							circleseg = shapeGeometry.AppendCircle();
							if (null != circleseg)
							{
								circleseg.Segment.FirstPoint.SetXYZ(pntArr[0].X, pntArr[0].Y, pntArr[0].Z);
								circleseg.Segment.SecondPoint.SetXYZ(pntArr[1].X, pntArr[1].Y, pntArr[1].Z);
								circleseg.Segment.ThirdPoint.SetXYZ(pntArr[2].X, pntArr[2].Y, pntArr[2].Z);
							}
						}
					}
					// After the loop a final line segment is appended, starting at the last point
					// of the final entry's point array.
					RO3dDataLib.IRO3dReShapeLineSegment linsegEnd = shapeGeometry.AppendLineSegment();
					if (null != linsegEnd)
					{
						// If aDrawingData is empty, pntArr is still null here, so this throws, the
						// bar stays appended, and the method returns false.
						int lineSegPos = pntArr.Count - 1;
						linsegEnd.Segment.FirstPoint.SetXYZ(pntArr[lineSegPos].X, pntArr[lineSegPos].Y, pntArr[lineSegPos].Z);
					}

					// The first two flags set the left and right hooks; the third one only chooses
					// the bar type in AssignRORebarParams.
					shapeGeometry.HaveLeftHook = isAnchorage;
					shapeGeometry.HaveRightHook = isAnchorage2;

					return AssignRORebarParams(bar, sSteel, iDiam, isAnchorage3);
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool AddBarPlaceholder(RO3dDataLib.IRO3dElement element, RCADPointArray pntsArr, string sSteel, double iDiam, bool isAnchorage, bool isAnchorage2, bool isAnchorage3, out int distrIndex)
			{
				distrIndex = 0;
				try
				{
					return true;
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			private bool AssignRORebarParams(RO3dDataLib.IRO3dReBar bar, string sSteel, double iDiam, bool isAnchorage3)
			{
				try
				{
					bar.SteelClass = sSteel;
					// Both the nominal and the real diameter receive the same value.
					bar.Diameter = iDiam;
					bar.DiameterReal = iDiam;
					// true gives a reinforcement bar and false gives a prestress bar.
					bar.BarType = isAnchorage3 ? RO3dDataLib.EROBarType.eBarTypeReinforcement : RO3dDataLib.EROBarType.eBarTypePrestress;
					return true;
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool AddFreeDistribution(RO3dDataLib.IRO3dElement element, RCADVector[] bars, double[] angles, RCADPoint origin, RCADVector zAxis, out int distrIndex)
			{
				distrIndex = 0;
				try
				{
					// Uses the single origin and z axis for every bar and delegates, so angles
					// must have at least bars.Length entries.
					RCADPoint[] pnts = new RCADPoint[bars.Length];
					RCADVector[] axes = new RCADVector[bars.Length];
					for (int i = 0; i < bars.Length; i++)
					{
						pnts[i] = new RCADPoint(origin);
						axes[i] = new RCADVector(zAxis);
					}
					return AddFreeDistributionMatrices(element, bars, angles, pnts, axes, out distrIndex);
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool AddFreeDistributionMatrices(RO3dDataLib.IRO3dElement element, RCADVector[] bars, double[] angles, RCADPoint[] origins, RCADVector[] zAxes, out int distrIndex)
			{
				distrIndex = 0;
				try
				{
					// The distribution is appended and indexed before any matrix is written, so on
					// failure the caller gets false but the distribution and its index already
					// exist.
					RO3dDataLib.IRO3dReFreeDistribution groupItem = element.Reinforcement.Distributions.AppendFreeDistr();
					distrIndex = groupItem.GetIndex();
					ROGeLib.ROGePoint3d origin = new ROGeLib.ROGePoint3dClass();
					ROGeLib.ROGeVector3d zAxis = new ROGeLib.ROGeVector3dClass();
					// These holders are reused on each pass, and CopyFrom moves the combined
					// result into the matrix the distribution owns.
					ROGeLib.ROGeMatrix3d rotHolder = new ROGeLib.ROGeMatrix3dClass();
					ROGeLib.ROGeVector3d trHolder = new ROGeLib.ROGeVector3dClass();
					ROGeLib.ROGeMatrix3d origHolder = new ROGeLib.ROGeMatrix3dClass();
					for (int indx = 0; indx < bars.Length; indx++)
					{
						origin.SetXYZ(origins[indx].X, origins[indx].Y, origins[indx].Z);
						zAxis.SetXYZ(zAxes[indx].X, zAxes[indx].Y, zAxes[indx].Z);
						// Each matrix is the rotation by angles[indx] about zAxes[indx] through
						// origins[indx], premultiplied by a translation of bars[indx]. A bar is
						// therefore rotated first and then shifted, and with angle 0 the result is
						// only a shift by the bar vector.
						rotHolder.SetToRotation(angles[indx], zAxis, origin);
						trHolder.SetXYZ(bars[indx].X, bars[indx].Y, bars[indx].Z);
						origHolder.SetToTranslation(trHolder);
						ROGeLib.ROGeMatrix3d matrix = groupItem.Append();
						// If the library returns no slot, this bar gets no matrix and the loop
						// moves on to the next one.
						if (null != matrix)
						{
							matrix.CopyFrom(rotHolder);
							matrix.PreMultBy(origHolder);
						}
					}
					return true;
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool AddZoneDistribution(RO3dDataLib.IRO3dElement element, RCADPoint start, RCADPoint end, double offset, RCADDistrZone[] distrDescr, out int distrIndex)
			{
				distrIndex = 0;
				try
				{
					RO3dDataLib.IRO3dReZoneDistribution zoneDistribution = element.Reinforcement.Distributions.AppendZoneDistr();
					distrIndex = zoneDistribution.GetIndex();

					// When no distribution line can be assigned, the method returns false, but the
					// zone distribution stays appended with its index set.
					ROGeLib.ROGeSingleLineSegment3d distrAxis = zoneDistribution.AssignLineDistributionLine();
					if (null != distrAxis)
					{
						distrAxis.FirstPoint.SetXYZ(start.X, start.Y, start.Z);
						distrAxis.LastPoint.SetXYZ(end.X, end.Y, end.Z);
						for (int j = 0; j < distrDescr.Length; j++)
						{
							RO3dDataLib.IRO3dReDistrZone distrItem = zoneDistribution.Append();
							distrItem.BarNum = distrDescr[j].nBar;
							distrItem.LeftOffset = distrDescr[j].dOffsetBeg;
							distrItem.RightOffset = distrDescr[j].dOffsetEnd;
							distrItem.Space = distrDescr[j].dSpace;
							// offset holds the end of the previous zone, so each width is measured
							// from it; starting at offset 0 with zone ends 100 and 250 gives
							// widths 100 and 150.
							distrItem.ZoneWidth = distrDescr[j].dEnd - offset;
							offset = distrDescr[j].dEnd;
						}
						return true;
					}
					return false;
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			internal bool AddParameterBar(RO3dDataLib.IRO3dElement element, string shapeCode, string sSteel, double iDiam, SortedList<string, double> parameters, RCADPoint origin, RCADVector[] axis, int leftHookAngle, int rightHookAngle, double leftHookLength, double rightHookLength, bool isAnchorage, out int barIndex)
            {
                RO3dDataLib.IRO3dReBar bar;

                // Same as AddParameterBarDetailed, but the created bar object is not returned.
                return AddParameterBarDetailed(element, shapeCode, sSteel, iDiam, parameters, origin, axis, leftHookAngle, rightHookAngle, leftHookLength, rightHookLength, isAnchorage, out barIndex, out bar);

            }
            // ------------------------------------------------------------------
            internal bool AddParameterBarDetailed(RO3dDataLib.IRO3dElement element, string shapeCode, string sSteel, double iDiam, SortedList<string, double> parameters, RCADPoint origin, RCADVector[] axis, int leftHookAngle, int rightHookAngle, double leftHookLength, double rightHookLength, bool isAnchorage, out int barIndex, out RO3dDataLib.IRO3dReBar bar)
			{
				barIndex = 0;
                bar = null;
				try
				{
					bar = element.Reinforcement.Shapes.AppendBar();
					barIndex = bar.GetIndex();
					RO3dDataLib.IRO3dReShapeParameters shapeGeometry = bar.AssignParameters();
					shapeGeometry.ShapeCode = shapeCode;
					RO3dDataLib.IRO3dReShapeParameter param;
					// SortedList keeps its keys sorted, so parameters are appended in key order
					// and not in insertion order; each value is looked up by the name just
					// assigned.
					for (int i = 0; i < parameters.Count; i++)
					{
						param = shapeGeometry.Append();
						param.Name = parameters.Keys[i];
						param.value = (double)parameters[param.Name];
					}
					// Hook angles arrive in degrees and are stored in radians, so 90 becomes about
					// 1.5708.
					shapeGeometry.LeftHookAngle = (Math.PI / 180) * leftHookAngle;
					shapeGeometry.LeftHookLength = leftHookLength;
					shapeGeometry.RightHookAngle = (Math.PI / 180) * rightHookAngle;
					shapeGeometry.RightHookLength = rightHookLength;

					ROGeLib.ROGePoint3d point = new ROGeLib.ROGePoint3dClass();
					point.SetXYZ(origin.X, origin.Y, origin.Z);
					ROGeLib.ROGeVector3d XAxis = new ROGeLib.ROGeVector3dClass();
					ROGeLib.ROGeVector3d YAxis = new ROGeLib.ROGeVector3dClass();
					ROGeLib.ROGeVector3d ZAxis = new ROGeLib.ROGeVector3dClass();
					XAxis.SetXYZ(axis[0].X, axis[0].Y, axis[0].Z);
					YAxis.SetXYZ(axis[1].X, axis[1].Y, axis[1].Z);
					ZAxis.SetXYZ(axis[2].X, axis[2].Y, axis[2].Z);
					// Sets the shape's local frame from origin and axis[0..2] in the same way as
					// SetShapeCoordSystem, so axis needs at least three vectors.
					shapeGeometry.ShapeLCSMatrix.SetCoordSystem(point, XAxis, YAxis, ZAxis);

					// isAnchorage is passed as the bar-type flag, where true gives reinforcement
					// and false gives prestress.
					return AssignRORebarParams(bar, sSteel, iDiam, isAnchorage);
				}
				catch
				{
					return false;
				}
			}
		}

		// ----------------------------------------------------------------------
		internal class SolidBuilder
		{
			private RO3dDataLib.RO3dMngr _Mng;
			// ------------------------------------------------------------------
			public SolidBuilder(RO3dDataLib.RO3dMngr mngr)
			{
				this._Mng = mngr;
			}
			// ------------------------------------------------------------------
			private void SetManagedBody(ref RO3dDataLib.RO3dBody acumBody, RO3dDataLib.RO3dBody body)
			{
				// On the first call acumBody is null and simply takes the new body; on later calls
				// the new piece is added into the accumulated body.
				if (null != acumBody)
				{
					acumBody.Add(body);
				}
				else
				{
					acumBody = body;
				}
			}
			// ------------------------------------------------------------------
			public bool CreateSweepFromPoints(RCADPointArray bndr, RCADPointArray hole, out RO3dDataLib.IROId bodyID)
			{
				bodyID = null;
				RO3dDataLib.RO3dBody body = null;
				// Passing a null accumulator makes each call build one standalone body that is
				// registered in the manager.
				return CreateSweepBody(bndr, hole, out bodyID, ref body);
			}
			// ------------------------------------------------------------------
			public bool CreateSweepBody(RCADPointArray bndr, RCADPointArray hole, out RO3dDataLib.IROId bodyID, ref RO3dDataLib.RO3dBody acumBody)
			{
				bodyID = null;
				try
				{
					ROGeLib.ROGePoint3d vertex = new ROGeLib.ROGePoint3dClass();
					// Only the first body of an accumulation is appended to the manager's body
					// list; later pieces are built as free objects and added into it through
					// SetManagedBody.
					RO3dDataLib.RO3dBody body = GetTempBody(acumBody);
					ROGeLib.ROGeBoundary3d boundary = new ROGeLib.ROGeBoundary3dClass();
					// Each boundary point starts one line segment of the outline, and the hole
					// points form a second outline in the same way.
					for (int bIndx = 0; bIndx < bndr.Count; bIndx++)
					{
						vertex.SetXYZ(bndr[bIndx].X, bndr[bIndx].Y, bndr[bIndx].Z);
						boundary.AppendLineSegment().FirstPoint = vertex;
					}
					ROGeLib.ROGeBoundary3d boundaryPath = new ROGeLib.ROGeBoundary3dClass();
					for (int pIndx = 0; pIndx < hole.Count; pIndx++)
					{
						vertex.SetXYZ(hole[pIndx].X, hole[pIndx].Y, hole[pIndx].Z);
						boundaryPath.AppendLineSegment().FirstPoint = vertex;
					}

					body.CreateSweep(boundary, boundaryPath);
					SetManagedBody(ref acumBody, body);
					// The returned id belongs to the accumulated body, not to the piece just
					// built, so repeated calls with one accumulator return the id of the same
					// growing body.
					bodyID = acumBody.ReturnId();
					return (null != bodyID);
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool CreateBoxFromPoints(RCADPoint p1, RCADPoint p2, out RO3dDataLib.IROId bodyID)
			{
				bodyID = null;
				RO3dDataLib.RO3dBody body = null;
				return CreateBoxBody(p1, p2, out bodyID, ref body);
			}
			// ------------------------------------------------------------------
			public bool CreateBoxBody(RCADPoint p1, RCADPoint p2, out RO3dDataLib.IROId bodyID, ref RO3dDataLib.RO3dBody acumBody)
			{
				bodyID = null;
				try
				{
					ROGeLib.ROGePoint3d point = new ROGeLib.ROGePoint3dClass();
					ROGeLib.ROGePoint3d point2 = new ROGeLib.ROGePoint3dClass();
					point.SetXYZ(p1.X, p1.Y, p1.Z);
					point2.SetXYZ(p2.X, p2.Y, p2.Z);
					RO3dDataLib.RO3dBody body = GetTempBody(acumBody);
					body.CreateBox(point, point2);
					SetManagedBody(ref acumBody, body);
					bodyID = acumBody.ReturnId();
					return (null != bodyID);
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			private RO3dDataLib.RO3dBody GetTempBody(RO3dDataLib.RO3dBody acumBody)
			{
				// The null check decides whether a body is registered in the manager or only built
				// as a piece to merge into the accumulator.
				if (null == acumBody)
				{
					return this._Mng.Bodies.Append();
				}
				else
				{
					return new RO3dDataLib.RO3dBodyClass();
				}
			}
			// ------------------------------------------------------------------
			public bool CreatePyramidFromPoints(RCADPointArray bndr, RCADPointArray hole, out RO3dDataLib.IROId bodyID)
			{
				bodyID = null;
				RO3dDataLib.RO3dBody body = null;
				return CreatePyramidBody(bndr, hole, out bodyID, ref body);
			}
			// ------------------------------------------------------------------
			public bool CreatePyramidBody(RCADPointArray bndr, RCADPointArray hole, out RO3dDataLib.IROId bodyID, ref RO3dDataLib.RO3dBody acumBody)
			{
				bodyID = null;
				try
				{
					ROGeLib.ROGePoint3d vertex = new ROGeLib.ROGePoint3dClass();
					RO3dDataLib.RO3dBody body = GetTempBody(acumBody);
					ROGeLib.ROGeBoundary3d boundary = new ROGeLib.ROGeBoundary3dClass();
					for (int bIndx = 0; bIndx < bndr.Count; bIndx++)
					{
						vertex.SetXYZ(bndr[bIndx].X, bndr[bIndx].Y, bndr[bIndx].Z);
						boundary.AppendLineSegment().FirstPoint = vertex;
					}
					ROGeLib.ROGeBoundary3d boundaryPath = new ROGeLib.ROGeBoundary3dClass();
					for (int pIndx = 0; pIndx < hole.Count; pIndx++)
					{
						vertex.SetXYZ(hole[pIndx].X, hole[pIndx].Y, hole[pIndx].Z);
						boundaryPath.AppendLineSegment().FirstPoint = vertex;
					}

					// Builds the outlines exactly as CreateSweepBody does; only the library call
					// that makes the solid differs.
					body.CreatePyramid(boundary, boundaryPath);
					SetManagedBody(ref acumBody, body);
					bodyID = acumBody.ReturnId();
					return (null != bodyID);
				}
				catch
				{
					return false;
				}
			}
			// ------------------------------------------------------------------
			public bool CreateCircleSweepFromPoints(RCADPoint pnt1, RCADPoint pnt2, double width, double height, double slopeHeight, out RO3dDataLib.IROId bodyID)
			{
				bodyID = null;
				RO3dDataLib.RO3dBody body = null;
				return CreateCircleSweepBody(pnt1, pnt2, width, height, slopeHeight, out bodyID, ref body);
			}
			// ------------------------------------------------------------------
			public bool CreateCircleSweepBody(RCADPoint pnt1, RCADPoint pnt2, double width, double height, double slopeHeight, out RO3dDataLib.IROId bodyID, ref RO3dDataLib.RO3dBody acumBody)
			{
				bodyID = null;
				try
				{
					ROGeLib.ROGePoint3d vertex = new ROGeLib.ROGePoint3dClass();
					ROGeLib.ROGePoint3d vertex1 = new ROGeLib.ROGePoint3dClass();
					vertex.SetXYZ(pnt1.X, pnt1.Y, pnt1.Z);
					vertex1.SetXYZ(pnt2.X, pnt2.Y, pnt2.Z);
					ROGeLib.ROGeVector3d vdir = new ROGeLib.ROGeVector3dClass();
					// The direction runs from pnt1 to pnt2, and the sweep path is a two-segment
					// outline starting at those same two points; the circle is built at pnt1 with
					// the given width.
					vdir.SetByPoints(vertex, vertex1);
					ROGeLib.ROGeBoundary3d boundaryPath = new ROGeLib.ROGeBoundary3dClass();
					boundaryPath.AppendLineSegment().FirstPoint = vertex;
					boundaryPath.AppendLineSegment().FirstPoint = vertex1;

					RO3dDataLib.RO3dBody body = GetTempBody(acumBody);
					body.CreateCircleSweep(vertex, vdir, width, boundaryPath);

					SetManagedBody(ref acumBody, body);
					bodyID = acumBody.ReturnId();
					return (null != bodyID);
				}
				catch
				{
					return false;
				}
			}
		}
	}

    // --------------------------------------------------------------------------
    public struct AREXRO3dShapeData
    {
        /// <summary>
        /// SegType sets how many of Points are read in AddBarShapeSegments: one for Segment, two
        /// for Arc and three for Circle.
        /// </summary>
        public AREXRO3dSegment SegType;
        public RCADPointArray Points;
    }
    // --------------------------------------------------------------------------
}

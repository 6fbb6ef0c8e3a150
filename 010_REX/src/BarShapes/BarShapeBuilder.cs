/*
 * Builds a reinforcing bar in the bar-shape database from a polyline and reads back the bar's real
 * geometry as line, arc and circle segments. TryGetShapes drives the flow: TryCreateBar moves the
 * points into a local frame from TryBuildLocalPoints, writes them with diameters, bend radii and
 * hook data, and returns the new bar id with that frame. ReadShapes then opens the same bar,
 * chains its segments end to end, and TryGetShapes maps every segment back to global coordinates
 * with the frame. IsClosed and HasNodeCover are read only inside TryCreateBar, so they must be set
 * before TryGetShapes is called.
 */
namespace BarShapes
{
	using System;
	using System.Collections.Generic;
	using REX.Common.Geometry;
	using REX.Common.Reinforcement;
	using Rcad.Common;

	internal class BarShapeBuilder
	{
		/// <summary>
		/// Input points in global coordinates, copied once by Initialize and never changed
		/// afterwards; the local copy is built per call.
		/// </summary>
		private RCADPointArray points;
		/// <summary>
		/// Stays null when no normal is given, which makes TryBuildLocalPoints fall back to
		/// hookVector or to the first three points.
		/// </summary>
		private RCADVector normalVector;
		private RCADVector hookVector;
		private double diameter;
		private double bendDiameter;
		private double hookBendDiameter;
		/// <summary>
		/// Hook angles are sent unchanged as RBCR_PAR_BAR_HOOKA1/A2; a non-zero value also turns
		/// off node cover at that end of an open bar.
		/// </summary>
		private double hookStartAngle;
		private double hookStartLength;
		private double hookEndAngle;
		private double hookEndLength;
		private bool isClosed;
		private bool hasNodeCover;

		public BarShapeBuilder(RebarGeometry.PointPattern bar)
		{
			// The start and end angles arrive in degrees and are converted to radians here, e.g.
			// 90 becomes π/2. Any failure of Initialize is raised as an exception with the
			// localized bar-shape error text.
			if (!this.Initialize(bar.Points, bar.AxisVector, bar.StartDirection, bar.Radius, bar.Width, bar.WebThickness, Math.PI * bar.StartIndex / 180.0, bar.StartAngle, Math.PI * bar.EndIndex / 180.0, bar.EndAngle))
			{
				throw new Exception(RCADTXT.BarShapeError());
			}
		}

		public BarShapeBuilder(GeometryModel.GeometryState bar)
		{
			if (!this.Initialize(bar.PrimaryCurve, bar.StartPoint, bar.StartTangents, bar.OriginX, bar.OriginY, bar.OriginZ, Math.PI * bar.StartIndex / 180.0, bar.MinParameter, Math.PI * bar.EndIndex / 180.0, bar.MaxParameter))
			{
				throw new Exception(RCADTXT.BarShapeError());
			}
		}

		public BarShapeBuilder(double[] points, double[] normvec, double[] hookvec, double diam, double bendDiam, double hookBendDiam, double hookStart, double hookStartLen, double hookEnd, double hookEndLen)
		{
			// Unlike the other two constructors, the hook angles are passed through as given, with
			// no degree conversion.
			if (!this.Initialize(points, normvec, hookvec, diam, bendDiam, hookBendDiam, hookStart, hookStartLen, hookEnd, hookEndLen))
			{
				throw new Exception(RCADTXT.BarShapeError());
			}
		}

		/// <summary>
		/// Fails only when points is null; a null normal or hook vector is allowed and leaves the
		/// matching field null.
		/// </summary>
		private bool Initialize(double[] points, double[] normvec, double[] hookvec, double diam, double bendDiam, double hookBendDiam, double hookStart, double hookStartLen, double hookEnd, double hookEndLen)
		{
			bool result;
			if (points == null)
			{
				result = false;
			}
			else
			{
				this.points = new RCADPointArray(points);
				if (normvec != null)
				{
					this.normalVector = new RCADVector(normvec);
				}
				if (hookvec != null)
				{
					this.hookVector = new RCADVector(hookvec);
				}
				this.diameter = diam;
				this.bendDiameter = bendDiam;
				this.hookBendDiameter = hookBendDiam;
				this.hookStartAngle = hookStart;
				this.hookStartLength = hookStartLen;
				this.hookEndAngle = hookEnd;
				this.hookEndLength = hookEndLen;
				result = true;
			}
			return result;
		}

		/// <summary>
		/// The getter and setter are overloads of the same name; the flag switches TryCreateBar
		/// between one full circle and a run of open segments.
		/// </summary>
		public bool IsClosed()
		{
			return this.isClosed;
		}

		public void IsClosed(bool value)
		{
			this.isClosed = value;
		}

		public bool HasNodeCover()
		{
			return this.hasNodeCover;
		}

		public void HasNodeCover(bool value)
		{
			this.hasNodeCover = value;
		}

		/// <summary>
		/// Any failure, including an exception from the database calls, gives false with shapes
		/// left null. On success each returned segment holds its points in the same global
		/// coordinates as the input.
		/// </summary>
		public bool TryGetShapes(out AREXRO3dShapeData[] shapes)
		{
			shapes = null;
			bool result;
			try
			{
				int num;
				TransformDbl transformDbl;
				if (!this.TryCreateBar(out num, out transformDbl))
				{
					result = false;
				}
				else
				{
					AREXRO3dShapeData[] array;
					if (!this.ReadShapes(num, out array))
					{
						result = false;
					}
					else
					{
						if (array == null)
						{
							result = false;
						}
						else
						{
							int num2 = 0;
							while (num2 < array.Length)
							{
								// The database keeps the bar in the local frame built by
								// TryBuildLocalPoints, so each point set is mapped back with the
								// same transform.
								array[num2].Points = new RCADPointArray(REXGeomUtilityBase.TransformManyPt2Global(array[num2].Points.ToArray(), transformDbl));
								num2++;
							}
							shapes = array;
							result = true;
						}
					}
				}
			}
			catch
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Reads the bar's RBCR_ATT_REAL_GEOMETRY data and turns each RBCR_ATT_RG_SEGMENT into one
		/// shape, in stored order.
		/// </summary>
		private bool ReadShapes(int barId, out AREXRO3dShapeData[] shapes)
		{
			shapes = null;
			bool result;
			try
			{
				List<AREXRO3dShapeData> list = new List<AREXRO3dShapeData>();
				REX.Common.DbShape.InvokeProxy.ROBarShapeDbAccess rObarShapeDbAccess = new REX.Common.DbShape.InvokeProxy.ROBarShapeDbAccess();
				REX.Common.DbShape.InvokeProxy.ROBarEditor rObarEditor = rObarShapeDbAccess.CreateBarEditor();
				if (rObarEditor.Open(barId, 0) == 0)
				{
					result = false;
				}
				else
				{
					REX.Common.DbShape.InvokeProxy.RbctData data = rObarEditor.GetData();
					REX.Common.DbShape.InvokeProxy.RbctAttribute attribute = data.GetAttribute("RBCR_ATT_REAL_GEOMETRY", -1);
					REX.Common.DbShape.InvokeProxy.RbctData pointerValue = attribute.GetDataPointerValue("RBCR_PAR_OBJECTDATA", -1);
					int attributeNumber = pointerValue.GetAttributeNumber("RBCR_ATT_RG_SEGMENT");
					short num = 0;
					while ((int)num < attributeNumber)
					{
						AREXRO3dShapeData item = default(AREXRO3dShapeData);
						attribute = pointerValue.GetAttribute("RBCR_ATT_RG_SEGMENT", num);
						long longValue = attribute.GetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE", -1);
						REX.Common.DbShape.InvokeProxy.RbctData pointerValue2 = attribute.GetDataPointerValue("RBCR_PAR_SEGMENT", -1);
						attribute = pointerValue2.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 1);
						longValue = attribute.GetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE", -1);
						RCADPointArray rcadpointArray = new RCADPointArray();
						RCADPoint value = new RCADPoint((double[])attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1));
						rcadpointArray.Add(value);
						// The boundary type picks the points read: type 0 is a straight segment
						// (first, last); type 2 is a circle (first, second, third, last); any
						// other type is an arc (first, second, last).
						if (longValue == 0L)
						{
							item.SegType = AREXRO3dSegment.Segment;
							value = new RCADPoint((double[])attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_LASTPOINT", -1));
							rcadpointArray.Add(value);
						}
						else
						{
							item.SegType = AREXRO3dSegment.Arc;
							value = new RCADPoint((double[])attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT", -1));
							rcadpointArray.Add(value);
							if (longValue == 2L)
							{
								item.SegType = AREXRO3dSegment.Circle;
								value = new RCADPoint((double[])attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT", -1));
								rcadpointArray.Add(value);
							}
							value = new RCADPoint((double[])attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_LASTPOINT", -1));
							rcadpointArray.Add(value);
						}
						// Keeps the chain continuous: if this segment does not start within
						// Epsilon of where the previous one ended, its points are reversed. The
						// first segment is never reversed, and the check only compares with the
						// first point.
						if (list.Count > 0)
						{
							RCADPointArray points = list[list.Count - 1].Points;
							double length = new RCADVector(points[points.Count - 1], rcadpointArray[0]).Length;
							if (length > REXGeomUtilityBase.Epsilon)
							{
								rcadpointArray.Reverse();
							}
						}
						item.Points = new RCADPointArray(rcadpointArray);
						list.Add(item);
						num += 1;
					}
					rObarEditor.Close();
					shapes = list.ToArray();
					result = (null != shapes);
				}
			}
			catch
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Creates an empty bar, fills in its shape definition and refreshes it so that the
		/// database computes the real geometry that ReadShapes later reads. The transform is
		/// returned so the caller can undo the local mapping.
		/// </summary>
		private bool TryCreateBar(out int barId, out TransformDbl transform)
		{
			barId = 0;
			transform = null;
			bool result;
			try
			{
				REX.Common.DbShape.InvokeProxy.ROBarShapeDbAccess rObarShapeDbAccess = new REX.Common.DbShape.InvokeProxy.ROBarShapeDbAccess();
				barId = rObarShapeDbAccess.CreateBar();
				if (barId == 0)
				{
					result = false;
				}
				else
				{
					RCADPointArray rcadpointArray = null;
					if (!this.TryBuildLocalPoints(out rcadpointArray, out transform))
					{
						result = false;
					}
					else
					{
						REX.Common.DbShape.InvokeProxy.ROBarEditor rObarEditor = rObarShapeDbAccess.CreateBarEditor();
						if (rObarEditor.Open(barId, 1) == 0)
						{
							result = false;
						}
						else
						{
							REX.Common.DbShape.InvokeProxy.RbctData data = rObarEditor.GetData();
							REX.Common.DbShape.InvokeProxy.RbctAttribute attribute = data.GetAttribute("RBCR_ATT_SHAPE_GEN", -1);
							attribute.SetDoubleValue("RBCR_PAR_DIAMETER", this.diameter, -1);
							attribute.SetDoubleValue("RBCR_PAR_DIAMETER_REAL", this.diameter, -1);
							// A closed bar is sent as one full circle through three of the local
							// points, at index 0, one third and two thirds of the count. This
							// needs at least 3 points.
							if (this.IsClosed())
							{
								RCADPointArray rcadpointArray2 = new RCADPointArray();
								rcadpointArray2.Add(rcadpointArray[0]);
								rcadpointArray2.Add(rcadpointArray[rcadpointArray.Count / 3]);
								rcadpointArray2.Add(rcadpointArray[2 * rcadpointArray.Count / 3]);
								data.SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", 1);
								attribute = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 0);
								attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", rcadpointArray2[0].ToArray(), -1);
								attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT", rcadpointArray2[1].ToArray(), -1);
								attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT", rcadpointArray2[2].ToArray(), -1);
								attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_COVER", 0, -1);
								attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER", 0, -1);
								attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * this.hookBendDiameter, -1);
								attribute = data.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
								RCADPoint rcadpoint = RCADGeom.CircleCenter(rcadpointArray2);
								// The lap is a tenth of the circle's length, in bar diameters:
								// radius 0.1 and diameter 0.01 give 2π·0.1/10 = 0.0628, then 6.28.
								double num = 2.0 * Math.PI * new RCADVector(rcadpoint, rcadpointArray2[0]).Length / 10.0;
								num /= this.diameter;
								attribute.SetDoubleValue("RBCR_PAR_BAR_LAP", num, -1);
							}
							else
							{
								// Short legs are lengthened first, so the boundary written below
								// is not the exact input polyline.
								this.AdjustShortSegments(ref rcadpointArray, this.diameter, this.bendDiameter);
								data.SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", (short)rcadpointArray.Count);
								short num2 = 0;
								while ((int)num2 < rcadpointArray.Count)
								{
									attribute = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", num2);
									attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", rcadpointArray[(int)num2].ToArray(), -1);
									attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_COVER", 0, -1);
									// Node cover is written only for the two end points. With
									// HasNodeCover set, an end without a hook gets cover
									// −0.5·diameter and an end with a hook gets none; without it,
									// both ends get cover 0.
									if ((int)num2 == 0 || (int)num2 == rcadpointArray.Count - 1)
									{
										if (this.HasNodeCover())
										{
											if (((int)num2 == 0 && this.hookStartAngle != 0.0) || ((int)num2 == rcadpointArray.Count - 1 && this.hookEndAngle != 0.0))
											{
												attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER", 0, -1);
											}
											else
											{
												attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER", 1, -1);
												attribute.SetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_NODECOVER", -0.5 * this.diameter, -1);
											}
										}
										else
										{
											attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER", 1, -1);
											attribute.SetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_NODECOVER", 0.0, -1);
										}
									}
									// End points use half the hook bend diameter and interior
									// points half the bend diameter, e.g. bend diameter 0.04 gives
									// radius 0.02 at each interior corner.
									double num3 = 0.5 * (((int)num2 <= 0 || (int)num2 >= rcadpointArray.Count - 1) ? this.hookBendDiameter : this.bendDiameter);
									attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", num3, -1);
									num2 += 1;
								}
							}
							attribute = data.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
							attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKA1", this.hookStartAngle, -1);
							attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKA2", this.hookEndAngle, -1);
							attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKL1", this.hookStartLength, -1);
							attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKL2", this.hookEndLength, -1);
							double v = 0.0;
							attribute.SetDoubleValue("RBCR_PAR_BAR_ALPHA", v, -1);
							// The refresh comes before Close so that the stored bar holds computed
							// geometry when ReadShapes opens it.
							rObarEditor.RefreshObject();
							rObarEditor.Close();
							result = true;
						}
					}
				}
			}
			catch
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Gives each leg at least bendDiam + diam + 0.0011 of length. A leg at or below that
		/// length is stretched along its own direction, and every later point moves by the same
		/// amount, so the later legs keep their lengths and directions. Example: diam 0.01 and
		/// bendDiam 0.04 give a limit of 0.0511; a leg of 0.03 is lengthened by 0.0211.
		/// </summary>
		private void AdjustShortSegments(ref RCADPointArray points, double diam, double bendDiam)
		{
			double value = 0.0011;
			double value2 = bendDiam + diam;
			for (int i = 1; i < points.Count; i++)
			{
				RCADVector rcadvector = new RCADVector(points[i - 1], points[i]);
				if (!(rcadvector.Length - value2 > value))
				{
					double num = value2 + value - rcadvector.Length;
					rcadvector = rcadvector.Unitary;
					// Because later points move rigidly, the next leg is checked again with the
					// shifted points as the loop goes on.
					for (int j = i; j < points.Count; j++)
					{
						RCADPointArray rcadpointArray = points;
						int index = j;
						rcadpointArray[index] += num * rcadvector;
					}
				}
			}
		}

		/// <summary>
		/// Builds a frame with its origin at the first point and its X axis running from the first
		/// point to the second. A single point gets the global X axis instead.
		/// </summary>
		private bool TryBuildLocalPoints(out RCADPointArray localPoints, out TransformDbl transform)
		{
			transform = null;
			localPoints = new RCADPointArray(this.points);
			bool flag = localPoints == null;
			bool result;
			if (flag)
			{
				result = false;
			}
			else
			{
				RCADPoint rcadpoint = new RCADPoint(localPoints[0]);
				RCADVector rcadvector;
				if (localPoints.Count > 1)
				{
					rcadvector = new RCADVector(localPoints[0], localPoints[1]).Unitary;
				}
				else
				{
					rcadvector = new RCADVector(1.0, 0.0, 0.0);
				}
				bool flag3 = this.normalVector != null;
				RCADVector rcadvector5;
				RCADVector rcadvector2;
				// There are three ways to find the frame: a given normal becomes Z, with Y = Z ×
				// X; a hook vector gives Y = −hook, with Z = X × Y; otherwise the plane of the
				// first three points gives Z, with Y = Z × X. Each way yields a right-handed set
				// of axes.
				if (flag3)
				{
					rcadvector2 = this.normalVector.Unitary;
					rcadvector5 = RCADVector.ProductVector(rcadvector2, rcadvector).Unitary;
				}
				else
				{
					if (this.hookVector != null)
					{
						rcadvector5 = -this.hookVector.Unitary;
						rcadvector2 = RCADVector.ProductVector(rcadvector, rcadvector5).Unitary;
					}
					else
					{
						// With no normal and no hook vector, the plane needs at least three
						// points; with fewer, the method gives false and the transform stays null.
						if (!(localPoints.Count > 2))
						{
							result = false;
							return result;
						}
						RCADVector rcadvector3 = new RCADVector(localPoints[1], localPoints[2]);
						rcadvector2 = RCADVector.ProductVector(rcadvector3, rcadvector).Unitary;
						rcadvector5 = RCADVector.ProductVector(rcadvector2, rcadvector).Unitary;
					}
				}
				transform = new TransformDbl();
				transform.BasisX = rcadvector.ToArray();
				transform.BasisY = rcadvector5.ToArray();
				transform.BasisZ = rcadvector2.ToArray();
				transform.Origin = rcadpoint.ToArray();
				localPoints = new RCADPointArray(REXGeomUtilityBase.TransformManyPt2Local(localPoints.ToArray(), transform));
				result = (null != localPoints);
			}
			return result;
		}

		/// <summary>
		/// Returns the origin of the bar's placement, or null if reading it throws, e.g. when the
		/// placement is missing.
		/// </summary>
		public static RCADPoint PlacementOrigin(RebarBars.RebarBar bar)
		{
			RCADPoint result;
			try
			{
				result = new RCADPoint(bar.Placement.Origin);
			}
			catch
			{
				result = null;
			}
			return result;
		}

		public static RCADPoint FrameOrigin(Stirrups.StirrupShape stirrup)
		{
			RCADPoint result;
			try
			{
				result = new RCADPoint(stirrup.Placement.Origin);
			}
			catch
			{
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Returns the placement axes as unit vectors in X, Y, Z order, or null if reading any of
		/// them throws.
		/// </summary>
		public static RCADVector[] PlacementAxes(RebarBars.RebarBar bar)
		{
			RCADVector[] result;
			try
			{
				RCADVector[] array = new RCADVector[]
				{
					new RCADVector(bar.Placement.BasisX).Unitary,
					new RCADVector(bar.Placement.BasisY).Unitary,
					new RCADVector(bar.Placement.BasisZ).Unitary
				};
				result = array;
			}
			catch
			{
				result = null;
			}
			return result;
		}

		/// <summary>
		/// The same as PlacementAxes, but for a stirrup's placement.
		/// </summary>
		public static RCADVector[] FrameAxes(Stirrups.StirrupShape stirrup)
		{
			RCADVector[] result;
			try
			{
				RCADVector[] array = new RCADVector[]
				{
					new RCADVector(stirrup.Placement.BasisX).Unitary,
					new RCADVector(stirrup.Placement.BasisY).Unitary,
					new RCADVector(stirrup.Placement.BasisZ).Unitary
				};
				result = array;
			}
			catch
			{
				result = null;
			}
			return result;
		}
	}
}

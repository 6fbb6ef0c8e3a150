/*
 * Helper routines for spread footing reinforcement: they look up hook lengths by bend angle, find
 * bar types, bending shapes, bar items and hooks by name, diameter or angle, reorder flat XYZ
 * point arrays, work out which way each end hook of a bar turns, and build description text and
 * cover parameter names. The lookups scan the lists that Controller returns, such as hook types,
 * hook segments, bending shapes and bar types. Each lookup returns the first match or falls back
 * to 0, an empty string or null. The helpers keep no state of their own. They read only the
 * extension's reinforcement data, the hasSelection flag, the units setting and the host's culture
 * name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.RO.BarNorm;
using REX.Common;
using Autodesk.RO.BarShape;
using REX.Common.Revit;
using Autodesk.RO.Base;

using REX.ContentGenerator.BuildingMaker;
using REX.ContentGenerator.IndividualFooting.Reinforcing;
using REX.ContentGenerator.Reinforcing;
using REX.DReinfFootingSpread.Resources.Strings;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB.Architecture;
using System.Windows.Forms;
using REX.Common.Revit.Geometry;
using REX.Common.Robot.Design;

using FootingReinforcement;
namespace FootingSpreadRebar
{
	internal partial class FootingReinforcementExtension : REXExtensionObject, FootingReinforcement.IExportCommand
	{
		/// <summary>
		/// Loads the hook items of the secondary bar set, then gathers bars into overlap groups.
		/// Each outer bar that is not yet assigned starts a group, and every later bar that
		/// overlaps it is added and marked assigned. An already assigned bar still adds an empty
		/// group. The groups stay local, and the method returns true on every path, including an
		/// empty set.
		/// </summary>
		private bool GroupBarsByOverlap()
		{
			FootingReinforcement.SecondaryBarSet barSet = ((RexExtensions.ExtensionHost)(object)ThisExtension).GetReinforcementData().SecondaryBars;
			barSet.HookItemsList();
			if (barSet.BarItemsList().Count > 0)
			{
				bool[] assigned = new bool[barSet.BarItemsList().Count];
				System.Collections.Generic.List<System.Collections.Generic.List<FootingReinforcement.RebarBar>> groups = new System.Collections.Generic.List<System.Collections.Generic.List<FootingReinforcement.RebarBar>>();
				// The loop stops before the last index, so the last bar can only join a group
				// started by an earlier bar.
				for (int first = 0; first < barSet.BarItemsList().Count - 1; first++)
				{
					System.Collections.Generic.List<FootingReinforcement.RebarBar> group = new System.Collections.Generic.List<FootingReinforcement.RebarBar>();
					if (!assigned[first])
					{
						FootingReinforcement.RebarBar bar = barSet.BarItemsList()[first];
						group.Add(bar);
						for (int next = first + 1; next < barSet.BarItemsList().Count; next++)
						{
							FootingReinforcement.RebarBar other = barSet.BarItemsList()[next];
							if (other.Overlaps(bar))
							{
								assigned[next] = true;
								group.Add(other);
							}
						}
					}
					groups.Add(group);
				}
			}
			return true;
		}

		/// <summary>
		/// Returns the scaled length of a 180° hook. The given hook type is used if its angle is π
		/// within 1e-5 radians. Otherwise the first matching hook type from Controller.GetHookTypes
		/// is used. Returns 0 when none matches, so callers must treat 0 as "no 180° hook".
		/// </summary>
		private double GetHook180Length(Autodesk.Revit.DB.Structure.RebarBarType barType, RebarHookType hookType, double scale)
		{
			double angle = System.Math.PI;
			double hookAngle;
			if (hookType != null)
			{
				hookAngle = Controller.GetHookAngle(hookType);
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(barType, hookType) * scale;
				}
			}
			ReadOnlyCollection<RebarHookType> hookTypes = Controller.GetHookTypes();
			double candidateAngle;
			foreach (RebarHookType candidate in hookTypes)
			{
				candidateAngle = Controller.GetHookAngle(candidate);
				if (System.Math.Abs(candidateAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(barType, candidate) * scale;
				}
			}
			return 0.0;
		}
		
		/// <summary>
		/// Same search as the RebarHookType overload, but against PolarSegment hooks and the
		/// Controller.GetHookSegments list, with the length taken from the bending shape.
		/// </summary>
		private double GetHook180Length(FootingReinforcement.BarBendingShape shape, global::Geometry.PolarSegment hook, double scale)
		{
			double angle = System.Math.PI;
			double hookAngle;
			if (null != hook)
			{
				hookAngle = hook.GetAngle();
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(shape, hook) * scale;
				}
			}
			ReadOnlyCollection<global::Geometry.PolarSegment> hooks = Controller.GetHookSegments();
			double candidateAngle;
			foreach (global::Geometry.PolarSegment candidate in hooks)
			{
				candidateAngle = candidate.GetAngle();
				if (System.Math.Abs(candidateAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(shape, candidate) * scale;
				}
			}
			return 0d;
		}

		/// <summary>
		/// Accepts either π/4 (45°) or 3π/4 (135°) within 1e-5 radians. The given hook wins if it
		/// matches. Otherwise the first hook type in list order matching either angle is used, and
		/// 0 is returned when none does.
		/// </summary>
		private double GetHook45Or135Length(Autodesk.Revit.DB.Structure.RebarBarType barType, RebarHookType hookType, double scale)
		{
			double angle;
			double hookAngle;
			
			if (hookType != null)
			{
				angle = System.Math.PI / 4.0;

				hookAngle = Controller.GetHookAngle(hookType);

				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(barType, hookType) * scale;
				}
				angle = (System.Math.PI / 4.0) + (System.Math.PI / 2.0);
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(barType, hookType) * scale;
				}
			}

			ReadOnlyCollection<RebarHookType> hookTypes = Controller.GetHookTypes();
			double targetAngle, candidateAngle;
			// Both target angles are tested per candidate, so an earlier 135° hook is chosen over
			// a later 45° one.
			foreach (RebarHookType candidate in hookTypes)
			{
				targetAngle = (System.Math.PI / 4.0);
				candidateAngle = Controller.GetHookAngle(candidate);
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(barType, candidate) * scale;
				}
				targetAngle = (System.Math.PI / 4.0) + (System.Math.PI / 2.0);
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(barType, candidate) * scale;
				}
			}
			return 0d;
		}

		/// <summary>
		/// PolarSegment counterpart of the 45°/135° lookup, with the same order of preference and
		/// the same 0 fallback.
		/// </summary>
		private double GetHook45Or135Length(FootingReinforcement.BarBendingShape shape, global::Geometry.PolarSegment hook, double scale)
		{
			double angle, hookAngle;
			if (null != hook)
			{
				angle = (System.Math.PI / 4.0);
				hookAngle = hook.GetAngle();
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(shape, hook) * scale;
				}
				angle = (System.Math.PI / 4.0) + (System.Math.PI / 2.0);
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(shape, hook) * scale;
				}
			}
			ReadOnlyCollection<global::Geometry.PolarSegment> hooks = Controller.GetHookSegments();
			double targetAngle, candidateAngle;
			foreach (global::Geometry.PolarSegment candidate in hooks)
			{
				targetAngle = (System.Math.PI / 4.0);
				candidateAngle = candidate.GetAngle();
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(shape, candidate) * scale;
				}
				targetAngle = (System.Math.PI / 4.0) + (System.Math.PI / 2.0);
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(shape, candidate) * scale;
				}
			}
			return 0d;
		}

		/// <summary>
		/// Accepts π/2 (90°) or 3π/2 (270°) within 1e-5 radians. The given hook type is preferred,
		/// then the first listed hook type matching either angle, else 0.
		/// </summary>
		private double GetHook90Or270Length(Autodesk.Revit.DB.Structure.RebarBarType barType, RebarHookType hookType, double scale)
		{
			double angle, hookAngle;
			if (hookType != null)
			{
				angle = System.Math.PI / 2.0;
				hookAngle = Controller.GetHookAngle(hookType);
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(barType, hookType) * scale;
				}
				angle = System.Math.PI + (System.Math.PI / 2.0);
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(barType, hookType) * scale;
				}
			}
			ReadOnlyCollection<RebarHookType> hookTypes = Controller.GetHookTypes();
			double targetAngle, candidateAngle;
			foreach (RebarHookType candidate in hookTypes)
			{
				targetAngle = (System.Math.PI / 2.0);
				candidateAngle = Controller.GetHookAngle(candidate);
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(barType, candidate) * scale;
				}
				targetAngle = System.Math.PI + (System.Math.PI / 2.0);
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(barType, candidate) * scale;
				}
			}
			return 0d;
		}
		
		/// <summary>
		/// PolarSegment counterpart of the 90°/270° lookup. The length comes from
		/// Controller.GetHookLength for the shape and the chosen segment, multiplied by scale.
		/// </summary>
		private double GetHook90Or270Length(FootingReinforcement.BarBendingShape shape, global::Geometry.PolarSegment hook, double scale)
		{
			double angle, hookAngle;
			if (null != hook)
			{
				angle = (System.Math.PI / 2.0);
				hookAngle = hook.GetAngle();
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(shape, hook) * scale;
				}
				angle = System.Math.PI + (System.Math.PI / 2.0);
				if (System.Math.Abs(hookAngle - angle) < 1e-05)
				{
					return Controller.GetHookLength(shape, hook) * scale;
				}
			}
			ReadOnlyCollection<global::Geometry.PolarSegment> hooks = Controller.GetHookSegments();
			double targetAngle, candidateAngle;
			foreach (global::Geometry.PolarSegment candidate in hooks)
			{
				targetAngle = (System.Math.PI / 2.0);
				candidateAngle = candidate.GetAngle();
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(shape, candidate) * scale;
				}
				targetAngle = System.Math.PI + (System.Math.PI / 2.0);
				if (System.Math.Abs(candidateAngle - targetAngle) < 1e-05)
				{
					return Controller.GetHookLength(shape, candidate) * scale;
				}
			}
			return 0d;
		}

		/// <summary>
		/// Linear, case-sensitive search. Returns the first item whose name matches, or null when
		/// none does or the list is empty.
		/// </summary>
		private FootingReinforcement.NamedItem FindByName(List<FootingReinforcement.NamedItem> items, string name)
		{
			for (int index = 0; index < items.Count; index++)
			{
				if (items[index].GetName() == name)
				{
					return items[index];
				}
			}
			return null;
		}
		
		/// <summary>
		/// Expects at least three XYZ points (nine values). Compares the length of the first
		/// segment with the length of the second. If the first is longer, every point moves one
		/// slot toward the start and the first point goes to the end. For example, A,B,C becomes
		/// B,C,A. The array is changed in place and the same reference is returned. A null or empty
		/// array is returned as is.
		/// </summary>
		private double[] ReversePointsIfNeeded(double[] points)
		{
			if (null != points && points.Length != 0)
			{
				double firstLength = System.Math.Sqrt((points[0] - points[3]) * (points[0] - points[3]) + (points[1] - points[4]) * (points[1] - points[4]) + (points[2] - points[5]) * (points[2] - points[5]));
				double secondLength = System.Math.Sqrt((points[3] - points[6]) * (points[3] - points[6]) + (points[4] - points[7]) * (points[4] - points[7]) + (points[5] - points[8]) * (points[5] - points[8]));
				if (firstLength > secondLength)
				{
					double[] firstPoint = new double[3];
					firstPoint[0] = points[0]; firstPoint[1] = points[1]; firstPoint[2] = points[2];
					int upperBound = points.GetUpperBound(0);
					for (int index = 3; index <= upperBound; index++)
					{
						points[index - 3] = points[index];
					}
					points[upperBound] = firstPoint[2]; points[upperBound - 1] = firstPoint[1]; points[upperBound - 2] = firstPoint[0];
				}
			}
			return points;
		}
		
		/// <summary>
		/// Builds a copy that starts at the point with the lowest X and Y, and leaves the input
		/// array unchanged.
		/// </summary>
		private double[] RotateToStartPoint(double[] points)
		{
			double tolerance = (0.001);
			double[] rotated = new double[points.Length];
			double minX = 999999.0;
			double minY = (9999999.0);
			int startIndex = -1;
			for (int pointCount = points.Length / 3, pointIndex = 0; pointIndex < pointCount; pointIndex++)
			{
				double[] point = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(points, pointIndex);
				// A point replaces the current start only when both X and Y are below the current
				// minimum plus the 0.001 tolerance, so a later near-tie wins. Points with only a
				// lower X do not. Example: (5,5),(0,0),(3,1) selects index 1, since (3,1) fails 3
				// < 0.001.
				if (point[0] < minX + tolerance && point[1] < minY + tolerance)
				{
					minX = point[0]; minY = point[1]; startIndex = pointIndex;
				}
			}
			points.CopyTo(rotated, 0);
			// startIndex stays -1 if no point beats the sentinel minima, and 0 needs no shift. In
			// both cases the copy keeps the original order.
			if (startIndex > 0)
			{
				// Each pass rotates the copy left by one point. Example: selecting index 1 turns
				// P0,P1,P2 into P1,P2,P0.
				for (int step = 0; step < startIndex; step++)
				{
					double[] firstPoint = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(rotated, 0);
					for (int index = 0; index < points.Length - 3; index++)
					{
						rotated[index] = rotated[index + 3];
					}
					rotated[points.Length - 3] = firstPoint[0]; rotated[points.Length - 2] = firstPoint[1]; rotated[points.Length - 1] = firstPoint[2];
				}
			}
			return rotated;
		}
		
		/// <summary>
		/// Feeds first into REXGeomUtility.MultiplyVector with a fixed axis and returns the product
		/// as a flat double array. second only decides which axis is used. It never enters the
		/// product.
		/// </summary>
		private double[] GetPerpendicularVector(double[] first, double[] second)
		{
			Autodesk.Revit.DB.XYZ firstVector = new Autodesk.Revit.DB.XYZ(first[0], first[1], first[2]);
			Autodesk.Revit.DB.XYZ secondVector = new Autodesk.Revit.DB.XYZ(second[0], second[1], second[2]);
			// When both vectors lie along X, or both lie along Y, the Z axis is used.
			if (System.Math.Abs(firstVector.Y) < 1e-05 &&
					System.Math.Abs(firstVector.Z) < 1e-05 &&
					System.Math.Abs(secondVector.Y) < 1e-05 &&
					System.Math.Abs(secondVector.Z) < 1e-05)
			{
				secondVector = new Autodesk.Revit.DB.XYZ(0.0, 0.0, 1.0);
			}
			else if (System.Math.Abs(firstVector.X) < 1e-05 &&
					System.Math.Abs(firstVector.Z) < 1e-05 &&
					System.Math.Abs(secondVector.X) < 1e-05 &&
					System.Math.Abs(secondVector.Z) < 1e-05)
			{
				secondVector = new Autodesk.Revit.DB.XYZ(0.0, 0.0, 1.0);
			}
			else if (System.Math.Abs(System.Math.Abs(firstVector.Z) - 1.0) < 1e-05 &&
					System.Math.Abs(System.Math.Abs(secondVector.Z) - 1.0) < 1e-05)
			{
				secondVector = new Autodesk.Revit.DB.XYZ(1.0, 0.0, 0.0);
			}
			else
			{
				secondVector = new Autodesk.Revit.DB.XYZ(0.0, 0.0, 1.0);
			}
			Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(firstVector, secondVector);
			Autodesk.Revit.DB.XYZArray result = new Autodesk.Revit.DB.XYZArray();
			result.Append(normal);
			return REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(result);
		}
		
		/// <summary>
		/// Returns value unchanged for the three listed constant names. Any other name, or null,
		/// gives 0.
		/// </summary>
		private double GetSupportedUserConstant(double value, string constantName)
		{
			string key;
			if ((key = constantName) != null)
			{
				switch (key)
				{
					case "UC_SectionDiam":
						return value;
					case "UC_Coeff":
						return value;
					case "UC_ForceDistLen":
						return value;
				}
			}
			return 0d;
		}

		/// <summary>
		/// Sets startHook and endHook to eUp or eDown from the bar's flat point array and the plane
		/// normal. A local frame comes from the first three points: X runs p0→p1, Y runs p1→p2, and
		/// Z is MultiplyVector(X, Y). Each end direction is tested for the side of its end segment
		/// it falls on within that frame. At least two points are required.
		/// </summary>
		private void ComputeBarHookDirections(double[] points, double[] normal, double[] startDirection, double[] endDirection, ref FootingReinforcement.BarDirection startHook, ref FootingReinforcement.BarDirection endHook)
		{
			int startIndex = 0, nextIndex = 1;
			int thirdIndex = 2;
			// With only two points there is no third point, so index 0 flags that one must be
			// synthesized below.
			if (thirdIndex >= points.Length / 3) { thirdIndex = 0; }
			REX.Common.Geometry.TransformDbl transform = new REX.Common.Geometry.TransformDbl();
			double[] startPoint, nextPoint, thirdPoint, axis, offset, axisX, axisY, axisZ, faceNormal, testPoint;
			int startSide, endSide;
			startPoint = new double[3] { points[3 * startIndex], points[3 * startIndex + 1], points[3 * startIndex + 2] };
			nextPoint = new double[3] { points[3 * nextIndex], points[3 * nextIndex + 1], points[3 * nextIndex + 2] };
			thirdPoint = new double[3] { points[3 * thirdIndex], points[3 * thirdIndex + 1], points[3 * thirdIndex + 2] };
			if (thirdIndex == startIndex)
			{
				// The synthesized third point is p1 offset by MultiplyVector of the p0→p1
				// direction and the normal, which keeps the frame from collapsing.
				axis = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(nextPoint, startPoint));	//X
				offset = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(axis, normal);
				thirdPoint = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(nextPoint, offset);
			}
			axisX = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(nextPoint, startPoint));   //X
			axisY = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(thirdPoint, nextPoint));	//Y
			axisZ = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(axisX, axisY);	//Z
			transform.BasisX = axisX; transform.BasisY = axisY; transform.BasisZ = axisZ;
			faceNormal = REX.Common.Geometry.REXGeomUtilityBase.CrossProductFace(startPoint, nextPoint, thirdPoint);
			// A missing or zero-length start direction is replaced by the first segment direction,
			// taken into the local frame, passed through TransofrmSinglePtFlat2Global with π/2,
			// normalized and mapped back to global.
			if (null == startDirection || REX.Common.Geometry.REXGeomUtilityBase.GetLength(startDirection) == 0)
			{
				startDirection = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(axisX, transform);
				startDirection = REX.Common.Geometry.REXGeomUtilityBase.TransofrmSinglePtFlat2Global(startDirection, System.Math.PI / 2.0);
				startDirection = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(startDirection);
				startDirection = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Global(startDirection, transform);
			}
			testPoint = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(startPoint, startDirection);
			testPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(testPoint, transform);
			startPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(startPoint, transform);
			nextPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(nextPoint, transform);
			// The sign of InSideLineXY is negated, so startSide is 1 or -1 depending on which side
			// of p0→p1 the point start+direction lies in local XY.
			startSide = -REX.Common.Geometry.REXGeomUtilityBase.InSideLineXY(startPoint, nextPoint, testPoint);
			// The end test uses the last segment (points n-2 and n-1) but keeps the frame built
			// from the first three points.
			startIndex = points.Length / 3 - 2; nextIndex = points.Length / 3 - 1;
			startPoint = new double[3] { points[3 * startIndex], points[3 * startIndex + 1], points[3 * startIndex + 2] };
			nextPoint = new double[3] { points[3 * nextIndex], points[3 * nextIndex + 1], points[3 * nextIndex + 2] };
			if (null == endDirection || REX.Common.Geometry.REXGeomUtilityBase.GetLength(endDirection) == 0)
			{
				axisX = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(nextPoint, startPoint));   //X
				endDirection = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(axisX, transform);
				endDirection = REX.Common.Geometry.REXGeomUtilityBase.TransofrmSinglePtFlat2Global(endDirection, System.Math.PI / 2.0);
				endDirection = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Global(endDirection, transform);
			}
			testPoint = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(nextPoint, endDirection);
			testPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(testPoint, transform);
			startPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(startPoint, transform);
			nextPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(nextPoint, transform);
			endSide = -REX.Common.Geometry.REXGeomUtilityBase.InSideLineXY(startPoint, nextPoint, testPoint);
			// If the given normal differs from the face normal of the first three points, side 1
			// gives start eUp and end eDown. Otherwise the mapping is inverted. Between them, the
			// two branches always assign both ref values.
			if (!(REX.Common.Geometry.REXGeomUtilityBase.CheckTheSamePoint(normal, faceNormal)))
			{
				startHook = startSide == 1 ? FootingReinforcement.BarDirection.eUp : FootingReinforcement.BarDirection.eDown;
				endHook = endSide == 1 ? FootingReinforcement.BarDirection.eDown : FootingReinforcement.BarDirection.eUp;
				return;
			}
			if (REX.Common.Geometry.REXGeomUtilityBase.CheckTheSamePoint(normal, faceNormal))
			{
				startHook = startSide == 1 ? FootingReinforcement.BarDirection.eDown : FootingReinforcement.BarDirection.eUp;
				endHook = endSide == 1 ? FootingReinforcement.BarDirection.eUp : FootingReinforcement.BarDirection.eDown;
			}
		}

		/// <summary>
		/// Loads design settings and, in the first family named "rebar", formats the description
		/// for the host's culture name. If that gives an empty string it tries the "default"
		/// language. Returns "" when loading fails or no such family exists, with trailing
		/// whitespace trimmed.
		/// </summary>
		private string LoadDesignDescription(double value, string text)
		{
			string description = "";
			RexExtensions.ExtensionHost host = (RexExtensions.ExtensionHost)(object)ThisExtension;
			DesignSettings settings = new DesignSettings(host);
			if (settings.LoadSettings())
			{
				List<DesignFamilly> families = settings.Families.Families;
				for (int index = 0; index < families.Count; index++)
				{
					if (families[index].Name == "rebar")
					{
						List<DesignLanguage> languages = families[index].Languages;
						description = FormatDescriptionForLanguage(value, text, languages, host.ThisApplication.Context2.Control.CultureInfoName);
						if (description != "")
						{
							break;
						}
						description = FormatDescriptionForLanguage(value, text, languages, "default");
						break;
					}
				}
			}
			return description.TrimEnd();
		}

		/// <summary>
		/// Uses the first language whose name matches. When hasSelection is set, the value is
		/// scaled by 100/UnitScale, rounded and put into the Imperial template with a "#" prefix.
		/// Otherwise it is multiplied by 1000, rounded and put into the Metric template. Example:
		/// 0.012 with template "%d %s" and text "T" gives "12 T". Returns "" when no language
		/// matches.
		/// </summary>
		private string FormatDescriptionForLanguage(double value, string text, List<DesignLanguage> languages, string languageName)
		{
			string description = "";
			for (int index = 0; index < languages.Count; index++)
			{
				if (languages[index].Name == languageName)
				{
					DesignDescription designDescription = languages[index].Description;
					if (hasSelection)
					{
						value = value * 100.0 / FootingReinforcement.FootingReinforcementData.UnitScale;
						description = designDescription.Imperial;
						value = (int)System.Math.Round(value);
						description = FormatTemplate(description, value, text, "#");
						break;
					}
					value = value * 1000.0;
					description = designDescription.Metric;
					value = (int)System.Math.Round(value);
					description = FormatTemplate(description, value, text, "");
					break;
				}
			}
			return description;
		}

		/// <summary>
		/// Copies the template one character at a time. "%d" becomes prefix plus number and "%s"
		/// becomes text. For any other "%x" the % is dropped and x is kept. Example: "%d/%s" with
		/// prefix "#", number 5 and text "T" gives "#5/T". A % must not be the last character,
		/// because the character after it is always read.
		/// </summary>
		private string FormatTemplate(string template, double number, string text, string prefix)
		{
			string result = "";
			for (int index = 0; index < template.Length; index++)
			{
				string part = template.Substring(index, 1);
				if (part == "%")
				{
					index++;
					part = template.Substring(index, 1);
					if (part == "d")
					{
						part = REX.Common.Geometry.REXGeomUtilityBase.ConnectString(prefix, number.ToString());
					}
					if (part == "s")
					{
						part = text;
					}
				}
				result = REX.Common.Geometry.REXGeomUtilityBase.ConnectString(result, part);
			}
			return result;
		}

		/// <summary>
		/// Returns the name of the first bending shape whose diameter is within 1e-5 of the given
		/// one and that holds an item with the given definition name. Returns "" when none is
		/// found.
		/// </summary>
		private string FindGroupNameForBar(double diameter, string itemName)
		{
			ReadOnlyCollection<FootingReinforcement.BarBendingShape> shapes = Controller.GetBendingShapes();
			foreach (FootingReinforcement.BarBendingShape shape in shapes)
			{
				if (System.Math.Abs(shape.GetDiameter() - diameter) < 1e-05)
				{
					foreach (FootingReinforcement.BarItem item in shape.GetBarItems())
					{
						if (item.GetDefinition().GetName() == itemName)
						{
							return shape.GetName();
						}
					}
				}
			}
			return "";
		}
		
		/// <summary>
		/// Matches the shape by exact name, then the item by definition name. On success the item
		/// is returned through bar. Otherwise both the shape and bar are null.
		/// </summary>
		private FootingReinforcement.BarBendingShape FindGroupAndBar(string groupName, string itemName, out FootingReinforcement.BarItem bar)
		{
			bar = null;
			ReadOnlyCollection<FootingReinforcement.BarBendingShape> shapes = Controller.GetBendingShapes();
			foreach (FootingReinforcement.BarBendingShape shape in shapes)
			{
				if (shape.GetName() == groupName)
				{
					foreach (FootingReinforcement.BarItem item in shape.GetBarItems())
					{
						if (item.GetDefinition().GetName() == itemName)
						{
							bar = item;
							return shape;
						}
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Converts each hook angle to degrees and compares it with the absolute value of angle, so
		/// -90 and 90 find the same hook. Returns the first match within 1e-5 degrees, or null.
		/// </summary>
		private global::Geometry.PolarSegment FindHookByAngle(int angle)
		{
			ReadOnlyCollection<global::Geometry.PolarSegment> hooks = Controller.GetHookSegments();
			foreach (global::Geometry.PolarSegment hook in hooks)
			{
				if (System.Math.Abs(hook.GetAngle() * (180.0 / System.Math.PI) - System.Math.Abs(angle)) < 1e-05)
				{
					return hook;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Builds the hook label from the localized hook text. For example, 90 gives "&lt;hook
		/// text&gt; - 90 deg.".
		/// </summary>
		private string BuildHookAngleLabel(int angle)
		{
			return REX.Common.Geometry.REXGeomUtilityBase.ConnectString(Texts.NameHookText(), " - ", angle.ToString(), " deg.");
		}

		private string FormatAngle(int angle)
		{
			return angle.ToString();
		}

		/// <summary>
		/// In SI the cover is multiplied by 1000, otherwise by 100/UnitScale. The cast then
		/// truncates instead of rounding. Example: SI 0.05 gives "REX_Cover_50".
		/// </summary>
		private string BuildCoverParameterName(double cover)
		{
			if (ThisExtension.ThisApplication.Context2.Engine.Units.UnitsSystem == Autodesk.REX.Common.REXUnitsSystemType.eSI)
			{
				cover = cover * 1000.0;
			}
			else
			{
				cover *= 100.0 / FootingReinforcement.FootingReinforcementData.UnitScale;
			}
			cover = (int)cover;
			return "REX_Cover_" + cover.ToString();
		}

		/// <summary>
		/// Searches the Controller bar types first, then every bar type in the Revit document,
		/// skipping null entries. Returns the first exact name match, or null.
		/// </summary>
		private RebarBarType FindBarTypeByName(string name)
		{
			ReadOnlyCollection<RebarBarType> barTypes = Controller.GetBarTypes();
			if (barTypes.Count > 0)
			{
				foreach (RebarBarType barType in barTypes)
				{
					if (barType.Name == name)
					{
						return barType;
					}
				}
			}
			RebarBarTypeSet documentBarTypes = RevitDocument.RebarBarTypes;
			foreach (RebarBarType documentBarType in documentBarTypes)
			{
				if (null != documentBarType)
				{
					string typeName = documentBarType.Name;
					if (typeName == name)
					{
						return documentBarType;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// The first pass needs a diameter within 0.001 and a steel material with the given name.
		/// The second pass accepts the first bar type by diameter alone, ignoring material. Returns
		/// null when no diameter matches.
		/// </summary>
		private RebarBarType FindBarTypeByDiameterAndMaterial(double diameter, string materialName)
		{
			ReadOnlyCollection<RebarBarType> barTypes = Controller.GetBarTypes();
			foreach (RebarBarType barType in barTypes)
			{
				if (System.Math.Abs(Controller.GetBarDiameter(barType) - diameter) < 0.001)
				{
					MaterialSteel material = Controller.GetBarMaterial(barType);
					if (null != material && material.Name == materialName)
					{
						return barType;
					}
				}
			}
			foreach (RebarBarType candidate in barTypes)
			{
				if (System.Math.Abs(Controller.GetBarDiameter(candidate) - diameter) < 0.001)
				{
					return candidate;
				}
			}
			return null;
		}

		/// <summary>
		/// Fails with false when SegmentIndex is outside data.Segments. Otherwise it copies the
		/// segment's name, diameter and material into geometry through the ref parameter. Each hook
		/// length is the hook type's multiplier times the bar diameter, and each angle is converted
		/// from radians to whole degrees. Example: multiplier 12 and diameter 0.016 give 0.192, and
		/// π/2 gives 90.
		/// </summary>
		private bool ApplyShapeHookData(ref FootingReinforcement.BarGeometry geometry, FootingReinforcement.PointGeometryData data)
		{
			if (geometry.SegmentIndex < 0 || geometry.SegmentIndex > data.Segments.Length - 1)
			{
				return false;
			}
			FootingReinforcement.GeometrySegment segment = data.Segments[geometry.SegmentIndex];
			geometry.Name = segment.Name;
			geometry.Diameter = segment.Diameter;
			geometry.Material = segment.Material;
			Autodesk.Revit.DB.Structure.RebarHookType startHookType = segment.StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
			double multiplier = Controller.GetHookLengthMultiplier(startHookType);
			geometry.StartHookLength = multiplier * segment.Diameter;
            geometry.StartHookAngle = (int)System.Math.Round(Controller.GetHookAngle(startHookType) * 180.0 / System.Math.PI);
			Autodesk.Revit.DB.Structure.RebarHookType endHookType = segment.EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
			multiplier = Controller.GetHookLengthMultiplier(endHookType);
			geometry.EndHookLength = multiplier * segment.Diameter;
            geometry.EndHookAngle = (int)System.Math.Round(Controller.GetHookAngle(endHookType) * 180.0 / System.Math.PI);
			return true;
		}
		/// <summary>
		/// Fills a HookParametersRecord the same way ApplyShapeHookData fills BarGeometry: the same
		/// index check, the same copied fields and the same multiplier-times-diameter lengths with
		/// angles rounded to degrees.
		/// </summary>
		private bool ApplyShapeHookDataToRecord(ref FootingReinforcement.HookParametersRecord record, FootingReinforcement.PointGeometryData data)
		{
			if (record.SegmentIndex < 0 || record.SegmentIndex > data.Segments.Length - 1)
			{
				return false;
			}
			FootingReinforcement.GeometrySegment segment = data.Segments[record.SegmentIndex];
			record.Name = segment.Name;
			record.Diameter = segment.Diameter;
			record.Material = segment.Material;
			Autodesk.Revit.DB.Structure.RebarHookType startHookType = segment.StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
			double multiplier = Controller.GetHookLengthMultiplier(startHookType);
			record.StartHookLength = multiplier * segment.Diameter;
			record.StartHookAngle = (int)System.Math.Round(Controller.GetHookAngle(startHookType) * 180.0 / System.Math.PI);
			Autodesk.Revit.DB.Structure.RebarHookType endHookType = segment.EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
			multiplier = Controller.GetHookLengthMultiplier(endHookType);
			record.EndHookLength = multiplier * segment.Diameter;
			record.EndHookAngle = (int)System.Math.Round(Controller.GetHookAngle(endHookType) * 180.0 / System.Math.PI);
			return true;
		}
	}
}

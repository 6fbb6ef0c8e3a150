using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Common.Geometry;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace DeformedBars
{
	//異形鉄筋用処理クラス
	class DeformedBar
	{
		private GeometryModel.GeometryState data;	// 異形鉄筋構造体
		public DeformedBar()
		{
			data = new GeometryModel.GeometryState();
		}
		// 異形鉄筋用構造体を直接渡してインスタンスを生成する。
		public DeformedBar(double[] _dblOutline, int _nPts, bool _blnIsClosed, double _dblDiam, string _strSteel,
				double _dblCover, double _dblBend, double _dblHookBend, int _intHookStartAngle, int _intHookEndAngle, int _Mat) :
				this(_dblOutline, _nPts, _blnIsClosed, _dblDiam, _strSteel, _dblCover, _dblBend, _dblHookBend, _intHookStartAngle, _intHookEndAngle, _Mat, 0.0, 0.0)
		{}
		/// <summary>
		/// Builds the bar from a flat X,Y,Z outline of _nPts points. The array is copied, so later
		/// changes to the caller's array do not reach this bar.
		/// </summary>
		public DeformedBar(double[] _dblOutline, int _nPts, bool _blnIsClosed, double _dblDiam, string _strSteel,
				double _dblCover, double _dblBend, double _dblHookBend, int _intHookStartAngle, int _intHookEndAngle, int _Mat,
				double _dblHookStartLen, double _dblHookEndLen)
		{
			data = new GeometryModel.GeometryState();
			data.Degree = _nPts;
			data.SecondaryCurve = new double[_dblOutline.Length];
			_dblOutline.CopyTo(data.SecondaryCurve, 0);
			data.Label = _strSteel;
			data.OriginX = _dblDiam;
			data.StartIndex = _intHookStartAngle;
			data.EndIndex = _intHookEndAngle;
			data.MinParameter = _dblHookStartLen;
			data.MaxParameter = _dblHookEndLen;
			data.Scale = _dblCover;
			data.OriginY = _dblBend;
			data.OriginZ = _dblHookBend;
			data.IsValid = _blnIsClosed;
			data.Kind = _Mat;
			// More than six doubles means at least three points, which the first-bend vectors
			// need. A shorter outline leaves the normal and the tangents unset.
			if (data.SecondaryCurve.Length > 6)
			{
				double[] w = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, 1), REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, 0));
				double[] a = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, 2), REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, 1));
				if (data.StartPoint == null)
				{
					// Unit vector from the first two segment vectors w and a. It is set only while
					// still null, and ComputeOutlinePoints uses it as the local Z axis.
					data.StartPoint = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(a, w));
				}
				if (data.StartTangents == null)
				{
					data.StartTangents = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(w, data.StartPoint));
				}
				double[] b;
				// A closed outline takes its end direction from the last point back to the first,
				// and an open one uses its last segment. Both read index Degree - 1, so _nPts must
				// be at least 2 and no more than the points in _dblOutline.
				if (data.IsValid)
				{
					b = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, 0), REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, data.Degree - 1));
				}
				else
				{
					b = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, data.Degree - 1), REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(data.SecondaryCurve, data.Degree - 2));
				}
				if (data.EndTangents == null)
				{
					data.EndTangents = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(b, data.StartPoint));
				}
			}
			ComputeOutlinePoints();
		}
		// 別の異形鉄筋オブジェクトを指定してインスタンスを生成する。
		public DeformedBar(DeformedBar Source)
		{
			// This is a deep copy: every array is cloned, so the two bars never share points.
			// PrimaryCurve is not copied but rebuilt by ComputeOutlinePoints, which reads
			// SecondaryCurve, so a source with a null outline throws there.
			GeometryModel.GeometryState Src = Source.GetData();
			data = new GeometryModel.GeometryState();
			data.Degree = Src.Degree;
			if (Src.SecondaryCurve != null)
			{
				data.SecondaryCurve = new double[Src.SecondaryCurve.Length];
				Src.SecondaryCurve.CopyTo(data.SecondaryCurve, 0);
			}
			else
			{
				data.SecondaryCurve = null;
			}
			if (Src.StartPoint != null)
			{
				data.StartPoint = new double[Src.StartPoint.Length];
				Src.StartPoint.CopyTo(data.StartPoint, 0);
			}
			else
			{
				data.StartPoint = null;
			}
			if (Src.ControlPolygon != null)
			{
				data.ControlPolygon = new double[Src.ControlPolygon.Length];
				Src.ControlPolygon.CopyTo(data.ControlPolygon, 0);
			}
			else
			{
				data.ControlPolygon = null;
			}
			data.Label = Src.Label;
			data.OriginX = Src.OriginX;
			data.StartIndex = Src.StartIndex;
			data.EndIndex = Src.EndIndex;
			data.Scale = Src.Scale;
			data.OriginY = Src.OriginY;
			data.OriginZ = Src.OriginZ;
			data.IsValid = Src.IsValid;
			data.Kind = Src.Kind;
			data.MinParameter = Src.MinParameter;
			data.MaxParameter = Src.MaxParameter;
			data.OriginZ = Src.OriginZ;
			data.Length = Src.Length;
			if (Src.StartTangents != null)
			{
				data.StartTangents = new double[Src.StartTangents.Length];
				Src.StartTangents.CopyTo(data.StartTangents, 0);
			}
			else
			{
				data.StartTangents = null;
			}
			if (Src.EndTangents != null)
			{
				data.EndTangents = new double[Src.EndTangents.Length];
				Src.EndTangents.CopyTo(data.EndTangents, 0);
			}
			else
			{
				data.EndTangents = null;
			}
			ComputeOutlinePoints();
		}
		// 異形鉄筋構造体を指定してインスタンスを生成する。
		public DeformedBar(GeometryModel.GeometryState Source)
		{
			// This is the same deep copy, taken from a bare GeometryState. The source object
			// itself is not kept.
			data = new GeometryModel.GeometryState();
			data.Degree = Source.Degree;
			if (Source.SecondaryCurve != null)
			{
				data.SecondaryCurve = new double[Source.SecondaryCurve.Length];
				Source.SecondaryCurve.CopyTo(data.SecondaryCurve, 0);
			}
			else
			{
				data.SecondaryCurve = null;
			}
			if (Source.StartPoint != null)
			{
				data.StartPoint = new double[Source.StartPoint.Length];
				Source.StartPoint.CopyTo(data.StartPoint, 0);
			}
			else
			{
				data.StartPoint = null;
			}
			if (Source.ControlPolygon != null)
			{
				data.ControlPolygon = new double[Source.ControlPolygon.Length];
				Source.ControlPolygon.CopyTo(data.ControlPolygon, 0);
			}
			else
			{
				data.ControlPolygon = null;
			}
			data.Label = Source.Label;
			data.OriginX = Source.OriginX;
			data.StartIndex = Source.StartIndex;
			data.EndIndex = Source.EndIndex;
			data.Scale = Source.Scale;
			data.OriginY = Source.OriginY;
			data.OriginZ = Source.OriginZ;
			data.IsValid = Source.IsValid;
			data.Kind = Source.Kind;
			data.MinParameter = Source.MinParameter;
			data.MaxParameter = Source.MaxParameter;
			data.OriginZ = Source.OriginZ;
			data.Length = Source.Length;
			if (Source.StartTangents != null)
			{
				data.StartTangents = new double[Source.StartTangents.Length];
				Source.StartTangents.CopyTo(data.StartTangents, 0);
			}
			else
			{
				data.StartTangents = null;
			}
			if (Source.EndTangents != null)
			{
				data.EndTangents = new double[Source.EndTangents.Length];
				Source.EndTangents.CopyTo(data.EndTangents, 0);
			}
			else
			{
				data.EndTangents = null;
			}
			ComputeOutlinePoints();
		}
		static VectorMath.VectorOps vectorOps = new VectorMath.VectorOps();
		static Geometry.AngleMath angleMath = new Geometry.AngleMath();
		// 異形鉄筋構造体の値を操作する。
		// 起こし点⇒折れ点
		public void ComputeOutlinePoints()
		{
			double[] a = new double[3];
			double[] b = new double[3];
			double[] s, v;
			// The offset from outline to bar axis is cover plus half the diameter. For example,
			// cover 40 and diameter 20 give 50.
			double radius = data.Scale + data.OriginX / 2.0;
			data.Order = 0;
			// The three spare doubles leave room for the repeated first point of a closed outline.
			data.PrimaryCurve = new double[data.SecondaryCurve.Length + 3];
			bool blnTrans = false;
			REX.Common.Geometry.TransformDbl transform_data = new REX.Common.Geometry.TransformDbl();
			// When the normal lies mostly off the Z axis (|Z| < 0.5) and two points can set the X
			// axis, the points move into a frame whose Z is that normal. Otherwise the offset
			// works directly in global XY, since the offset below uses only X and Y.
			if (data.StartPoint != null && Math.Abs(data.StartPoint[2]) < 0.5 && data.Degree >= 2)
			{
				transform_data.Origin = new double[] { data.SecondaryCurve[0], data.SecondaryCurve[1], data.SecondaryCurve[2] };
				
				a = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(angleMath.Subtract(vectorOps.GetPoint(data.SecondaryCurve, 1), vectorOps.GetPoint(data.SecondaryCurve, 2)));
				transform_data.BasisX = a;
				transform_data.BasisY = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(a, data.StartPoint));
				transform_data.BasisZ = data.StartPoint;
				data.SecondaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(data.SecondaryCurve, transform_data);
				blnTrans = true;
			}
			int t;
			// Points are numbered from 1 to Degree here. Each corner moves by radius along both
			// adjoining segments. At an open end the missing segment is replaced by a
			// perpendicular, so the end is offset square to its segment.
			for (t = 1; t <= data.Degree; t++)
			{
				s = vectorOps.GetPoint(data.SecondaryCurve, t);
				if (t > 1)
				{
					a = angleMath.Subtract(s, vectorOps.GetPoint(data.SecondaryCurve, t - 1));
				}
				if (t < data.Degree)
				{
					b = angleMath.Subtract(s, vectorOps.GetPoint(data.SecondaryCurve, t + 1));
				}
				if (t == 1)
				{
					a = data.IsValid ? angleMath.Subtract(s, vectorOps.GetPoint(data.SecondaryCurve, data.Degree)) : angleMath.Perpendicular2D(b);
				}
				if (t == data.Degree)
				{
					b = data.IsValid ? angleMath.Subtract(s, vectorOps.GetPoint(data.SecondaryCurve, 1)) : angleMath.Scale(angleMath.Perpendicular2D(a), -1.0);
				}
				v = angleMath.IntersectOffsetLines(s, a, b, radius);
				data.Order++;
				vectorOps.SetPoint(data.PrimaryCurve, data.Order, v[0], v[1], vectorOps.GetZ(data.SecondaryCurve, t));
			}
			if (data.IsValid)
			{
				// A closed outline repeats its first point at the end, so Order becomes Degree +
				// 1.
				vectorOps.CopyPoint(data.PrimaryCurve, ++data.Order, data.PrimaryCurve, 1);
			}
			data.PrimaryCurve = vectorOps.TakeFirstPoints(data.PrimaryCurve, data.Order);
			if (blnTrans)
			{
				// Both curves go back to global coordinates, so SecondaryCurve keeps its original
				// frame after the round trip.
				data.SecondaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Global(data.SecondaryCurve, transform_data);
				data.PrimaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Global(data.PrimaryCurve, transform_data);
			}
		}
		// 折れ点⇒起こし点
		public void ComputeOutlineFromPoints()
		{
			double[] a = new double[3];
			double[] b = new double[3];
			double[] s, v;
			// The negative radius offsets the other way, turning bend points back into outline
			// points.
			double radius = -(data.Scale + data.OriginX / 2.0);
			data.Degree = 0;
			data.SecondaryCurve = new double[data.PrimaryCurve.Length + 3];
			bool blnTrans = false;
			REX.Common.Geometry.TransformDbl transform_data = new REX.Common.Geometry.TransformDbl();
			if (data.StartPoint != null && Math.Abs(data.StartPoint[2]) < 0.5 && data.Order >= 2)
			{
				transform_data.Origin = new double[] { data.PrimaryCurve[0], data.PrimaryCurve[1], data.PrimaryCurve[2] };

				a = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(angleMath.Subtract(vectorOps.GetPoint(data.PrimaryCurve, 1), vectorOps.GetPoint(data.PrimaryCurve, 2)));
				transform_data.BasisX = a;
				transform_data.BasisY = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(a, data.StartPoint));
				transform_data.BasisZ = data.StartPoint;
				data.PrimaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(data.PrimaryCurve, transform_data);
				blnTrans = true;
			}
			int t;
			for (t = 1; t <= data.Order; t++)
			{
				s = vectorOps.GetPoint(data.PrimaryCurve, t);
				if (t > 1)
				{
					a = angleMath.Subtract(s, vectorOps.GetPoint(data.PrimaryCurve, t - 1));
				}
				if (t < data.Order)
				{
					b = angleMath.Subtract(s, vectorOps.GetPoint(data.PrimaryCurve, t + 1));
				}
				if (t == 1)
				{
					a = data.IsValid ? angleMath.Subtract(s, vectorOps.GetPoint(data.PrimaryCurve, data.Order)) : angleMath.Perpendicular2D(b);
				}
				if (t == data.Order)
				{
					b = data.IsValid ? angleMath.Subtract(s, vectorOps.GetPoint(data.PrimaryCurve, 1)) : angleMath.Scale(angleMath.Perpendicular2D(a), -1.0);
				}
				v = angleMath.IntersectOffsetLines(s, a, b, radius);
				data.Degree++;
				vectorOps.SetPoint(data.SecondaryCurve, data.Degree, v[0], v[1], vectorOps.GetZ(data.SecondaryCurve, t));
			}
			if (data.IsValid)
			{
				vectorOps.CopyPoint(data.SecondaryCurve, ++data.Degree, data.SecondaryCurve, 1);
			}
			data.SecondaryCurve = vectorOps.TakeFirstPoints(data.SecondaryCurve, data.Degree);
			//起こし点を折れ点と同じ法線ベクトル(通り芯)上に載せ直す----------------
			for (int i = 1; i <= data.Order; i++)
			{
				// Index i * 3 - 1 is the Z of point i; for example, it is 2 for the first point.
				// In the local frame this is the height along the normal.
				data.SecondaryCurve[i * 3 - 1] = data.PrimaryCurve[i * 3 - 1];
			}
			if (blnTrans)
			{
				data.SecondaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Global(data.SecondaryCurve, transform_data);
				data.PrimaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Global(data.PrimaryCurve, transform_data);
			}
		}

		// 異形鉄筋構造体を返す。
		public GeometryModel.GeometryState GetData()
		{
			// This returns the live state, not a copy, so changes made to it act on this bar
			// directly.
			return data;
		}
		// 異形鉄筋構造体を設定する。
		public void SetData(GeometryModel.GeometryState a)
		{
			// The reference is stored as given, and the offset outline is not recomputed.
			data = a;
		}
		// 異形鉄筋の実体を移動、回転させる。
		public virtual void TransformBy(REX.Common.Geometry.TransformDbl a)
		{
			data.ApplyTransform(a);
		}
		public static bool operator ==(DeformedBar a, DeformedBar b)
		{
			// Equality is whatever GeometryState's == defines. A null operand throws here, and !=
			// is built on this operator.
			return a.GetData() == b.GetData();
		}
		public static bool operator !=(DeformedBar a, DeformedBar b)
		{
			if (a == b)
			{
				return false;
			}
			else
			{
				return true;
			}
		}
	}

}

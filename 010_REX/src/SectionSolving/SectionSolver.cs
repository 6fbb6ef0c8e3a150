using System;
using System.Collections.Generic;
using App.Steps;
using GeometryModel;

namespace SectionSolving
{
	/// <summary>
	/// Places the longitudinal bars of a column section inside its ties. Every method returns the
	/// number of bars and fills two flat x, y, z arrays: the bar centres and, for each bar, the
	/// unit direction from the bar towards the inside of the section.
	/// </summary>
	internal class SectionSolver
	{
		private const double Tolerance = 1e-09;

		public SectionSolver()
		{
		}

		/// <summary>
		/// Bars on a circle: the section outline has the given radius about centre, the bars lie
		/// offset (cover plus tie diameter) plus half a bar diameter inside it. The first bar sits
		/// on startAxis from the centre; the others follow clockwise when clockwise is set.
		/// </summary>
		public int PlaceCircular(out double[] coordinates, out double[] directions, double[] center, double[] startAxis, double radius, double offset, int count, double diameter, bool clockwise)
		{
			if (count < 1)
			{
				coordinates = new double[0];
				directions = new double[0];
				return 0;
			}
			double cx = center != null && center.Length > 0 ? center[0] : 0.0;
			double cy = center != null && center.Length > 1 ? center[1] : 0.0;
			double cz = center != null && center.Length > 2 ? center[2] : 0.0;
			double ax = startAxis != null && startAxis.Length > 0 ? startAxis[0] : 1.0;
			double ay = startAxis != null && startAxis.Length > 1 ? startAxis[1] : 0.0;
			double start = Math.Atan2(ay, ax);
			double barRadius = radius - offset - 0.5 * diameter;
			double step = 2.0 * Math.PI / count * (clockwise ? -1.0 : 1.0);
			coordinates = new double[3 * count];
			directions = new double[3 * count];
			for (int i = 0; i < count; i++)
			{
				double angle = start + i * step;
				double cos = Math.Cos(angle);
				double sin = Math.Sin(angle);
				coordinates[3 * i] = cx + barRadius * cos;
				coordinates[3 * i + 1] = cy + barRadius * sin;
				coordinates[3 * i + 2] = cz;
				directions[3 * i] = -cos;
				directions[3 * i + 1] = -sin;
				directions[3 * i + 2] = 0.0;
			}
			return count;
		}

		/// <summary>
		/// Bars inside a closed tie: one bar in each corner and counts[k] bars in all along side k
		/// (corners included), evenly spaced.
		/// </summary>
		public int PlaceClosed(out double[] coordinates, out double[] directions, GeometryState tie, int[] counts, double diameter)
		{
			return PlaceInRing(out coordinates, out directions, tie, counts, diameter);
		}

		/// <summary>
		/// Bars inside an open (lapped) tie. The tie's ends overlap, so it is treated as the ring
		/// through its points.
		/// </summary>
		public int PlaceOpen(out double[] coordinates, out double[] directions, GeometryState tie, int[] counts, double diameter, bool lapped)
		{
			return PlaceInRing(out coordinates, out directions, tie, counts, diameter);
		}

		/// <summary>
		/// Bars for a layout of several tie parts: they are placed in the part that encloses the
		/// largest area, which is the outer tie.
		/// </summary>
		public int PlaceGeneral(out double[] coordinates, out double[] directions, GeometryState[] parts, StepKind orientation, int[] counts, int[] indices, double diameter)
		{
			int best = -1;
			double bestArea = 0.0;
			if (parts != null)
			{
				for (int i = 0; i < parts.Length; i++)
				{
					List<double[]> ring = GetRing(parts[i]);
					double area = Math.Abs(SignedArea(ring));
					if (best < 0 || area > bestArea)
					{
						best = i;
						bestArea = area;
					}
				}
			}
			if (best < 0)
			{
				coordinates = new double[0];
				directions = new double[0];
				return 0;
			}
			return PlaceInRing(out coordinates, out directions, parts[best], counts, diameter);
		}

		private int PlaceInRing(out double[] coordinates, out double[] directions, GeometryState tie, int[] counts, double diameter)
		{
			List<double[]> ring = GetRing(tie);
			List<double[]> points = new List<double[]>();
			List<double[]> normals = new List<double[]>();
			int n = ring.Count;
			if (n >= 3)
			{
				// Positive area: counter-clockwise, the inside lies to the left of each side.
				double side = SignedArea(ring) >= 0.0 ? 1.0 : -1.0;
				double offset = 0.5 * tie.OriginX + 0.5 * diameter;
				double[][] corners = new double[n][];
				double[][] cornerNormals = new double[n][];
				for (int i = 0; i < n; i++)
				{
					double[] prev = ring[(i + n - 1) % n];
					double[] cur = ring[i];
					double[] next = ring[(i + 1) % n];
					double[] n1 = InwardNormal(prev, cur, side);
					double[] n2 = InwardNormal(cur, next, side);
					double dot = n1[0] * n2[0] + n1[1] * n2[1];
					double factor = Math.Abs(1.0 + dot) < Tolerance ? 0.0 : offset / (1.0 + dot);
					corners[i] = new double[] { cur[0] + factor * (n1[0] + n2[0]), cur[1] + factor * (n1[1] + n2[1]), cur[2] };
					cornerNormals[i] = Normalize(new double[] { n1[0] + n2[0], n1[1] + n2[1], 0.0 });
				}
				for (int i = 0; i < n; i++)
				{
					points.Add(corners[i]);
					normals.Add(cornerNormals[i]);
					int count = (counts != null && i < counts.Length) ? counts[i] : 2;
					double[] a = corners[i];
					double[] b = corners[(i + 1) % n];
					double[] sideNormal = InwardNormal(ring[i], ring[(i + 1) % n], side);
					for (int k = 1; k < count - 1; k++)
					{
						double t = (double)k / (double)(count - 1);
						points.Add(new double[] { a[0] + t * (b[0] - a[0]), a[1] + t * (b[1] - a[1]), a[2] + t * (b[2] - a[2]) });
						normals.Add(sideNormal);
					}
				}
			}
			coordinates = new double[3 * points.Count];
			directions = new double[3 * points.Count];
			for (int i = 0; i < points.Count; i++)
			{
				Array.Copy(points[i], 0, coordinates, 3 * i, 3);
				Array.Copy(normals[i], 0, directions, 3 * i, 3);
			}
			return points.Count;
		}

		/// <summary>
		/// The tie's axis points (PrimaryCurve, Order points) without the repeated closing point,
		/// repeated points and points on a straight run.
		/// </summary>
		private static List<double[]> GetRing(GeometryState tie)
		{
			List<double[]> ring = new List<double[]>();
			double[] curve = tie.PrimaryCurve;
			if (curve == null)
			{
				return ring;
			}
			int count = Math.Min(tie.Order > 0 ? tie.Order : curve.Length / 3, curve.Length / 3);
			for (int i = 0; i < count; i++)
			{
				double[] p = new double[] { curve[3 * i], curve[3 * i + 1], curve[3 * i + 2] };
				if (ring.Count == 0 || Distance(ring[ring.Count - 1], p) > 1e-06)
				{
					ring.Add(p);
				}
			}
			while (ring.Count > 1 && Distance(ring[0], ring[ring.Count - 1]) < 1e-06)
			{
				ring.RemoveAt(ring.Count - 1);
			}
			bool removed = true;
			while (removed && ring.Count > 3)
			{
				removed = false;
				for (int i = 0; i < ring.Count; i++)
				{
					double[] prev = ring[(i + ring.Count - 1) % ring.Count];
					double[] cur = ring[i];
					double[] next = ring[(i + 1) % ring.Count];
					double cross = (cur[0] - prev[0]) * (next[1] - cur[1]) - (cur[1] - prev[1]) * (next[0] - cur[0]);
					if (Math.Abs(cross) < 1e-10)
					{
						ring.RemoveAt(i);
						removed = true;
						break;
					}
				}
			}
			return ring;
		}

		private static double SignedArea(List<double[]> ring)
		{
			double area = 0.0;
			for (int i = 0; i < ring.Count; i++)
			{
				double[] a = ring[i];
				double[] b = ring[(i + 1) % ring.Count];
				area += a[0] * b[1] - b[0] * a[1];
			}
			return 0.5 * area;
		}

		private static double[] InwardNormal(double[] from, double[] to, double side)
		{
			double[] d = Normalize(new double[] { to[0] - from[0], to[1] - from[1], 0.0 });
			return new double[] { -d[1] * side, d[0] * side, 0.0 };
		}

		private static double[] Normalize(double[] v)
		{
			double length = Math.Sqrt(v[0] * v[0] + v[1] * v[1] + v[2] * v[2]);
			if (length < Tolerance)
			{
				return new double[] { 0.0, 0.0, 0.0 };
			}
			return new double[] { v[0] / length, v[1] / length, v[2] / length };
		}

		private static double Distance(double[] a, double[] b)
		{
			double dx = a[0] - b[0];
			double dy = a[1] - b[1];
			double dz = a[2] - b[2];
			return Math.Sqrt(dx * dx + dy * dy + dz * dz);
		}
	}
}

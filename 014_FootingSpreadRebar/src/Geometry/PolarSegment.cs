/*
 * Holds a named segment given by an angle and a length factor, built empty, copied from another
 * segment, or from whole degrees converted to radians. Equality checks the inherited named part
 * first, then both numbers within 1E-05.
 */
using System;

namespace Geometry
{
	using FootingReinforcement;

	internal class PolarSegment : NamedElement
	{
		private double angle;
		private double lengthFactor;

		public PolarSegment()
		{
			this.Reset();
		}

		public PolarSegment(PolarSegment Hook)
		{
			this.SetName(Hook.GetName());
			this.angle = Hook.GetAngle();
			this.lengthFactor = Hook.GetLengthFactor();
		}

		public PolarSegment(string name, double angle, double lenFactory)
		{
			this.SetName(name);
			this.angle = angle;
			this.lengthFactor = lenFactory;
		}

		public PolarSegment(string name, int angle, double lenFactory)
		{
			this.SetName(name);
			// Whole degrees become radians, e.g. 90 gives 90 * PI / 180 ≈ 1.5708; the double
			// overload stores its angle unconverted.
			this.angle = (double)angle * Math.PI / 180.0;
			this.lengthFactor = lenFactory;
		}

		static PolarSegment()
		{
		}

		public override void Reset()
		{
			base.Reset();
			this.angle = 0.0;
			this.lengthFactor = 0.0;
		}

		public double GetAngle()
		{
			return angle;
		}

		public void SetAngle(double a)
		{
			angle = a;
		}

		public double GetLengthFactor()
		{
			return lengthFactor;
		}

		public void SetLengthFactor(double a)
		{
			lengthFactor = a;
		}

		public static bool operator ==(PolarSegment a, PolarSegment b)
		{
			if ((object)a != null && (object)b != null)
			{
				if ((NamedElement)a != (NamedElement)b)
				{
					return false;
				}
				// Angle and length factor may each differ by up to 1E-05, so 0.5 and 0.500005
				// still match.
				if (Math.Abs(a.angle - b.angle) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(a.lengthFactor - b.lengthFactor) > 1E-05)
				{
					return false;
				}
			}
			if ((object)a == null && (object)b != null)
			{
				return false;
			}
			if ((object)a != null && (object)b == null)
			{
				return false;
			}
			// Reached when both are null, or both are present and every check passed.
			return true;
		}

		public static bool operator !=(PolarSegment a, PolarSegment b)
		{
			if (a == b)
			{
				return false;
			}
			return true;
		}
	}
}

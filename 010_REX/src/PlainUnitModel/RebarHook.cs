/*
 * Named hook value built on TextValue that adds an angle and a length factor. Constructors copy
 * another hook, store a double angle as given, or take an int in degrees and convert it. Reset
 * clears the text part and zeroes both numbers. Equality compares the text part, then both numbers
 * within 1e-05, and treats two nulls as equal.
 */
using System;
using REX.Common;
using TextValues;
namespace PlainUnitModel
{
	internal class RebarHook : TextValue
	{

		#region Instance Field Declarations 

		private double hookAngle;
		private double hookLengthFactor;

		#endregion

		#region Constructors 

		public RebarHook()
		{
			Reset();
		}

		public RebarHook(RebarHook Hook)
		{
			SetValue(Hook.GetValue());
			hookAngle = Hook.GetAngle();
			hookLengthFactor = Hook.GetLengthFactor();
		}

		public RebarHook(string name, double angle, double lenFactory)
		{
			SetValue(name);
			hookAngle = angle;
			hookLengthFactor = lenFactory;
		}

		/// <summary>
		/// The int overload reads the angle as degrees, so 90 becomes 90 * π / 180 ≈ 1.5708; a
		/// double argument selects the other overload and is stored unchanged.
		/// </summary>
		public RebarHook(string name, int angle, double lenFactory)
		{
			SetValue(name);
			hookAngle = angle * Math.PI / 180;
			hookLengthFactor = lenFactory;
		}

		#endregion

		#region TypeInitializer 

		static RebarHook()
		{
		}

		#endregion

		#region Instance Methods 

		public override void Reset()
		{
			base.Reset();
			hookAngle = 0.0;
			hookLengthFactor = 0.0;
		}

		public double GetAngle()
		{
			return hookAngle;
		}

		public void SetAngle(double a)
		{
			hookAngle = a;
		}

		public double GetLengthFactor()
		{
			return hookLengthFactor;
		}

		public void SetLengthFactor(double a)
		{
			hookLengthFactor = a;
		}

		#endregion

		#region Operators 

		public static bool operator ==(RebarHook a, RebarHook b)
		{
			const double Tol = 1e-05;
			if ((((object)a) != null) && (((object)b) != null))
			{
				// Casting to TextValue makes this call the base class operator rather than this
				// one, so it does not recurse.
				if (a as TextValue != b as TextValue)
				{
					return false;
				}
				if (Math.Abs(a.hookAngle - b.hookAngle) > Tol)
				{
					return false;
				}
				if (Math.Abs(a.hookLengthFactor - b.hookLengthFactor) > Tol)
				{
					return false;
				}
			}
			if ((((object)a) == null) && (((object)b) != null))
			{
				return false;
			}
			if ((((object)a) != null) && (((object)b) == null))
			{
				return false;
			}
			return true;
		}

		public static bool operator !=(RebarHook a, RebarHook b)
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

		#endregion
	}
}

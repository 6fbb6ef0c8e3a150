/*
 * Angle constants and conversions; ToDeg rounds to a whole degree, e.g. 0.7854 rad gives 45, and
 * Epsilon is a small comparison tolerance.
 */
using System;


namespace REX.Common.Math
{
	static class REXConstData
	{
		public const double pi = System.Math.PI;
		public const double Epsilon = 0.00001;
		public const double DegToRad = pi / 180.0;
		public const double RadToDeg = 180 / pi;

		public static int ToDeg(double a)
		{
			return (int)System.Math.Round(REXConstData.RadToDeg * a);
		}
			
		public static double ToRad(int a)
		{
			return REXConstData.DegToRad * a;
		}
	}
}

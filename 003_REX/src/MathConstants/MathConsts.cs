/*
 * Groups pi, a fixed small value 0.00001, and the factors converting degrees to radians and back.
 */
using System;

namespace MathConstants
{
    static class MathConsts
	{
		public const double Pi = Math.PI;
        public const double Epsilon = 0.00001;
        public const double DegToRad = Math.PI / 180.0;
        public const double RadToDeg = 180.0 / Math.PI;
	}
}

/*
 * Holds shared numeric constants and converts between radians and whole degrees, rounding the
 * degree result to the nearest integer.
 */
using System;

namespace REX.Common.Math
{
    static class REXConstData
    {
        public const double pi = 3.141592653589793;

        public const double Epsilon = 1e-5;

        public const double DegToRad =0.017453292519943295;
        public const double RadToDeg =57.29577951308232;

        //Convert radian to degrees
        public static int ToDeg(double a)
        {
            // Math.Round rounds exact midpoints to even by default, so 0.5236 rad gives 30 and an
            // exact 44.5 gives 44.
            return (int)System.Math.Round(a * RadToDeg);
        }

        //converts degrees to radian
        public static double ToRad(int a)
        {
            return (double)a*DegToRad;
        }

    }
}

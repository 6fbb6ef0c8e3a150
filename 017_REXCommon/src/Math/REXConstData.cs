using System;

namespace REX.Common.Math
{
    using Math = System.Math;
    internal static class REXConstData
    {
        /// <summary>
        /// Числа Pi
        /// </summary>
        public const double pi = System.Math.PI;

        /// <summary>
        /// Погрешность
        /// </summary>
        public const double Epsilon = 1e-5;

        /// <summary>
        /// Количество радиан в одном градусе
        /// </summary>
        public const double DegToRad = pi / 180.0;

        /// <summary>
        /// Количество градусов в одном радиане
        /// </summary>
        public const double RadToDeg = 180.0 / pi;

        /// <summary>
        /// Перевод кол-во радиан в градусы
        /// </summary>
        /// <param name="a">Кол-во радиан</param>
        /// <returns>Кол-во градусов</returns>
        public static int ToDeg(double a)
        {
            // Rounds to the nearest whole degree, so the fraction is lost: 0.5 rad gives 28.65
            // degrees, which becomes 29.
            return (int)System.Math.Round(a * RadToDeg);
        }

        /// <summary>
        /// Перевод кол-во градусов в радианы
        /// </summary>
        /// <param name="a">Кол-во градусов</param>
        /// <returns>Кол-во радиан</returns>
        public static double ToRad(int a) { return a * DegToRad; }
    }
}

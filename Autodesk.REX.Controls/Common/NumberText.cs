// The program's own missing code: how the unit-aware edit boxes write and read numbers
// (Autodesk.REX.Controls.Common): rounding to an increment or a fraction, the decimal separator,
// engineering format, and fractions such as "1 3/8" on entry.
using System;
using System.Globalization;

namespace Autodesk.REX.Controls.Common
{
	internal static class NumberText
	{
		/// <summary>
		/// Rounds a value to the increment (0: no rounding) or, for a fraction, to 1/denominator.
		/// </summary>
		public static double Round(double value, EControlType type, double increment, int denominator)
		{
			if (double.IsNaN(value) || double.IsInfinity(value))
				return value;
			if (type == EControlType.Integer)
				return Math.Round(value, MidpointRounding.AwayFromZero);
			if (type == EControlType.Fraction && denominator > 0)
				return Math.Round(value * denominator, MidpointRounding.AwayFromZero) / denominator;
			if (increment > 0)
			{
				double rounded = Math.Round(value / increment, MidpointRounding.AwayFromZero) * increment;
				return Math.Round(rounded, Decimals(increment));
			}
			return value;
		}

		/// <summary>The number of decimals an increment such as 0.01 or 1E-08 shows.</summary>
		public static int Decimals(double increment)
		{
			if (increment <= 0 || increment >= 1)
				return 0;
			int decimals = (int)Math.Ceiling(-Math.Log10(increment) - 1e-9);
			return Math.Max(0, Math.Min(15, decimals));
		}

		/// <summary>Writes a value as the edit box shows it.</summary>
		public static string Format(double value, EControlType type, double increment, int denominator, bool engineering, string separator)
		{
			if (double.IsNaN(value))
				return "";
			value = Round(value, type, increment, denominator);
			string text;
			if (type == EControlType.Integer)
				text = value.ToString("0", CultureInfo.InvariantCulture);
			else if (type == EControlType.Fraction)
				text = FormatFraction(value, denominator > 0 ? denominator : FractionDenominator(increment));
			else if (engineering)
				text = value.ToString(increment > 0 ? "0." + new string('#', Math.Max(1, Decimals(increment))) + "E+00" : "0.###############E+00", CultureInfo.InvariantCulture);
			else if (increment > 0)
				text = value.ToString("0." + new string('#', Decimals(increment)), CultureInfo.InvariantCulture).TrimEnd('.');
			else
				text = value.ToString("R", CultureInfo.InvariantCulture);
			if (text == "-0")
				text = "0";
			if (!string.IsNullOrEmpty(separator) && separator != ".")
				text = text.Replace(".", separator);
			return text;
		}

		/// <summary>The denominator of a fractional increment such as 0.0625 (1/16); 0 when none.</summary>
		public static int FractionDenominator(double increment)
		{
			if (increment <= 0 || increment >= 1)
				return 0;
			return (int)Math.Round(1.0 / increment);
		}

		private static string FormatFraction(double value, int denominator)
		{
			if (denominator <= 1)
				return Math.Round(value).ToString(CultureInfo.InvariantCulture);
			bool negative = value < 0;
			long units = (long)Math.Round(Math.Abs(value) * denominator);
			long whole = units / denominator;
			long numerator = units % denominator;
			long d = denominator;
			for (long g = Gcd(numerator, d); g > 1; g = Gcd(numerator, d))
			{
				numerator /= g;
				d /= g;
			}
			string text = numerator == 0 ? whole.ToString(CultureInfo.InvariantCulture)
				: whole == 0 ? numerator + "/" + d
				: whole + " " + numerator + "/" + d;
			return negative && units != 0 ? "-" + text : text;
		}

		private static long Gcd(long a, long b)
		{
			while (b != 0)
			{
				long t = a % b;
				a = b;
				b = t;
			}
			return a;
		}

		/// <summary>
		/// Reads a number written with the separator (or a point), as a fraction ("3/8", "1 3/8") or
		/// in engineering format; a unit symbol written after the number is allowed.
		/// </summary>
		public static bool TryParse(string text, string separator, string unitSymbol, out double value)
		{
			value = 0;
			if (text == null)
				return false;
			string s = text.Trim();
			if (!string.IsNullOrEmpty(unitSymbol) && s.EndsWith(unitSymbol, StringComparison.Ordinal))
				s = s.Substring(0, s.Length - unitSymbol.Length).Trim();
			if (s.Length == 0)
				return false;
			if (!string.IsNullOrEmpty(separator) && separator != ".")
				s = s.Replace(separator, ".");
			int slash = s.IndexOf('/');
			if (slash > 0)
				return TryParseFraction(s, slash, out value);
			if (s.IndexOf(' ') >= 0)
				return false;
			return double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out value)
				&& !double.IsNaN(value) && !double.IsInfinity(value);
		}

		private static bool TryParseFraction(string s, int slash, out double value)
		{
			value = 0;
			string left = s.Substring(0, slash).Trim();
			string right = s.Substring(slash + 1).Trim();
			double whole = 0;
			int space = left.LastIndexOf(' ');
			bool negative = left.StartsWith("-", StringComparison.Ordinal);
			if (space > 0)
			{
				if (!double.TryParse(left.Substring(0, space), NumberStyles.Float, CultureInfo.InvariantCulture, out whole))
					return false;
				left = left.Substring(space + 1);
			}
			double numerator, denominator;
			if (!double.TryParse(left, NumberStyles.Float, CultureInfo.InvariantCulture, out numerator)
				|| !double.TryParse(right, NumberStyles.Float, CultureInfo.InvariantCulture, out denominator)
				|| denominator == 0)
				return false;
			double fraction = Math.Abs(numerator) / denominator;
			value = space > 0 ? (negative ? whole - fraction : whole + fraction) : numerator / denominator;
			return true;
		}
	}
}

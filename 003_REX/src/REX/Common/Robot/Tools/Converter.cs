/*
 * Copies values between RobotOM arrays, which are indexed from 1, and .NET lists or arrays, which
 * are indexed from 0. Numeric values are converted between the extension's base units and the
 * RobotOM interface units along the way.
 */
using System.Collections.Generic;
using RobotOM;
using static REX.Common.REXUnits;
using Autodesk.REX.Common;

using REX.Common.Geometry;

namespace REX.Common.Robot.Tools
{
	// Array converters
	
	public static class Converter
	{
	    //ext -> Robot
		public static void Convert(List<double> input, RobotValuesArray output, EnumUnits units, REXExtension ext)
		{
			int i = 1;
			// The target is sized to the list first, so indices 1 to Count are valid for Set.
			output.SetSize(input.Count);

			foreach (double val in input)
			{
				double valN = val;

				output.Set(i, ext.Units.Interface(valN, units, 1, REXInterfaceType.RobotOM));
				i++;
			}
		}

	    //Robot -> ext
		public static void Convert(RobotValuesArray input, ref List<double> output, int count, EnumUnits units, REXExtension ext)
		{
			output.Clear();

			// Stops at whichever limit is smaller: with 5 input values and count 3, only the first
			// 3 are converted.
			for (int i = 1; i <= input.Count && i <= count; i++)
				output.Add(ext.Units.Base(input.Get(i), units, REXInterfaceType.RobotOM));
		}

	    //Robot -> ext
		public static void Convert(RobotValuesArray input, ref double[] output, EnumUnits units, REXExtension ext)
		{
		    int count = input.Count;
			output = new double[count];

			// Robot index i lands in array slot i - 1.
			for (int i = 1; i <= count; i++)
				output.SetValue(ext.Units.Base(input.Get(i), units, REXInterfaceType.RobotOM), i - 1);
		}

	    //Robot -> ext
		public static void Convert(RobotNamesArray input, ref List<string> output)
		{
			output.Clear();

			for (int i = 1; i <= input.Count; i++)
				output.Add(input.Get(i));
		}

	    //Robot -> ext
		public static void Convert(RobotNamesArray input, ref string[] output)
		{
		    int count = input.Count;
			output = new string[count];

			for (int i = 1; i <= count; i++)
				output.SetValue(input.Get(i), i - 1);
		}
	}
}

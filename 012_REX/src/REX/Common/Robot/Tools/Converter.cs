using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using RobotOM;

namespace REX.Common.Robot.Tools
{
    /// <summary>
    /// converter for various types of data
    /// useful when data need to be passed between user interface and robot structures
    /// </summary>
    public static class Converter
    {
        #region Converter
        /// <summary>
        /// Convert input list in RobotValuesArray
        /// </summary>
        public static void Convert(List<double> input, RobotValuesArray output, REXUnits.EnumUnits units, REXExtension ext)
        {
            // RobotValuesArray indices start at 1, so input[0] goes to slot 1.
            int i = 1;

            output.SetSize(input.Count);
            foreach (double val in input)
            {
                double value = val;
                // Each value goes through the units service from interface units to the Robot
                // side. The unit type applies to every element.
                output.Set(i, ext.Units.Interface(value, units, 1, REXInterfaceType.INTERFACE_PDS));
                i++;
            }
        }

        /// <summary>
        /// Convert at most count values of input RobotValuesArray in List<double>
        /// </summary>
        public static void Convert(RobotValuesArray input, ref List<double> output, int count, REXUnits.EnumUnits units, REXExtension ext)
        {
            output.Clear();
            // Copies min(input.Count, count) values. For example, Count 5 and count 3 gives the
            // first three, and count 0 or less gives an empty list.
            for (int i = 1; i <= input.Count && i <= count; i++)
                output.Add(ext.Units.Base(input.Get(i), units, REXInterfaceType.INTERFACE_PDS));
        }

        /// <summary>
        /// Convert input RobotValuesArray in array<double>
        /// </summary>
        public static void Convert(RobotValuesArray input, ref double[] output, REXUnits.EnumUnits units, REXExtension ext)
        {
            int n = input.Count;

            // Output is always replaced by a new array sized to input.Count. Robot's slot i maps
            // to array index i-1.
            output = new double[n];
            for (int i = 1; i <= n; i++)
                output.SetValue(ext.Units.Base(input.Get(i), units, REXInterfaceType.INTERFACE_PDS), (i - 1));
        }


        /// <summary>
        /// Convert input RobotNamesArray to List<string>
        /// </summary>
        public static void Convert(RobotNamesArray input, ref List<string> output)
        {
            // The caller's list is reused and cleared. The 1-based names array maps in order to
            // list positions starting at 0.
            output.Clear();
            for (int i = 1; i <= input.Count; i++)
                output.Add(input.Get(i));

        }
        /// <summary>
        /// Conver input RobotNamesArray to array<string>
        /// </summary>
        public static void Convert(RobotNamesArray input, ref string[] output)
        {
            int n = input.Count;

            output = new string[n];
            for (int i = 1; i <= n; i++)
                output.SetValue(input.Get(i), (i - 1));
        }
        #endregion Converter
    }

}

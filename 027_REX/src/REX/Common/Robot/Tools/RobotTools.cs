using System;
using System.Collections.Generic;
using RobotOM;

namespace REX.Common.Robot.Tools
{
    /// <summary>
    /// Converters Manager.
    /// Contains methods to convert object types between .NET interfaces and Robot Automation interfaces.
    /// </summary>
    public static class Converter
    {
        /// <summary>
        /// Converts from a List of double to {Robot} RobotValuesArray.
        /// </summary>
        /// <param name="input">List of double</param>
        /// <param name="output">{Robot} RobotValuesArray</param>
        /// <param name="units">REXUnits.EnumUnits</param>
        /// <param name="ext">REXExtension</param>
        public static void Convert(List<double> input, RobotValuesArray output, REXUnits.EnumUnits units, REXExtension ext)
        {
            // Robot arrays are 1-based, so writing starts at index 1; a list of 3 values fills
            // slots 1, 2 and 3.
            int index = 1;
            output.SetSize(input.Count);

            foreach (double val in input)
            {
                double _val = val;
                // Each value goes from the add-in's base units to the user's interface units
                // before it reaches Robot.
                output.Set(index, ext.Units.Interface(_val, units, 1, Autodesk.REX.Common.REXInterfaceType.INTRF_USER));
                index++;
            }
        }

        /// <summary>
        /// Converts from a {Robot} RobotValuesArray to List of double.
        /// </summary>
        /// <param name="input">{Robot} RobotValuesArray</param>
        /// <param name="output">List of double</param>
        /// <param name="count">Maximum number of elements extracted by method.</param>
        /// <param name="units">REXUnits.EnumUnits</param>
        /// <param name="ext">REXExtension</param>
        public static void Convert(RobotValuesArray input, ref List<double> output, int count, REXUnits.EnumUnits units, REXExtension ext)
        {
            output.Clear();

            // Stops at whichever is smaller, the array length or count; with 5 stored values and
            // count 3 only the first three are read, and count 0 or less leaves the list empty.
            for (int i = 1; i <= input.Count && i <= count; i++)
            {
                // Reverse of the writing conversion: interface units back to base units.
                output.Add(ext.Units.Base(input.Get(i), units, Autodesk.REX.Common.REXInterfaceType.INTRF_USER));
            }
        }

        /// <summary>
        /// Converts from a {Robot} RobotValuesArray to Array of double.
        /// </summary>
        /// <param name="input">{Robot} RobotValuesArray</param>
        /// <param name="output">Array of double</param>
        /// <param name="units">REXUnits.EnumUnits</param>
        /// <param name="ext">REXExtension</param>
        public static void Convert(RobotValuesArray input, ref double[] output, REXUnits.EnumUnits units, REXExtension ext)
        {
            int count = input.Count;
            output = new double[count];

            for (int i = 1; i <= count; i++)
            {
                // Shifts from Robot's 1-based index to the 0-based .NET array, so Robot item 1
                // lands in output[0].
                output.SetValue(ext.Units.Base(input.Get(i), units, Autodesk.REX.Common.REXInterfaceType.INTRF_USER), i - 1);
            }
        }

        /// <summary>
        /// Converts from a {Robot} RobotNamesArray to List of string.
        /// </summary>
        /// <param name="input">{Robot} RobotNamesArray</param>
        /// <param name="output">List of string</param>
        public static void Convert(RobotNamesArray input, ref List<string> output)
        {
            output.Clear();
            for (int i = 1; i <= input.Count; i++)
            {
                output.Add(input.Get(i) as string);
            }
        }

        /// <summary>
        /// Converts from a {Robot} RobotNamesArray to an Array of string.
        /// </summary>
        /// <param name="input">{Robot} RobotNamesArray</param>
        /// <param name="output">Array of string</param>
        public static void Convert(RobotNamesArray input, ref string[] output)
        {
            int count = input.Count;
            output = new string[count];

            for (int i = 1; i <= count; i++)
            {
                // A name that is not a string becomes null through the as cast rather than
                // throwing.
                output.SetValue(input.Get(i) as string, i - 1);
            }
        }

    }

    /// <summary>
    /// Contains the data of a section profile.
    /// </summary>
    public class SectionParams
    {
        public int type;
        public int shapeType;
        public REX.Common.Geometry.REXSectionDimens Dimens;
        public string name = "";
        public string materialName = "";
        public string familyName = "";

        /// <summary>
        /// Constructor.
        /// </summary>
        public SectionParams()
        {
            Dimens = new REX.Common.Geometry.REXSectionDimens();
        }

        /// <summary>
        /// Copies the data of another section.
        /// </summary>
        /// <param name="par">The section to copy from.</param>
        public void Copy(SectionParams par)
        {
            type = par.type;
            shapeType = par.shapeType;
            name = par.name;
            materialName = par.materialName;
            familyName = par.familyName;
            // The dimensions are copied into an object of this section's own, so a later change to
            // one section's dimensions leaves the other's as they are.
            Dimens = new REX.Common.Geometry.REXSectionDimens();
            foreach (System.Reflection.FieldInfo field in typeof(REX.Common.Geometry.REXSectionDimens).GetFields())
                field.SetValue(Dimens, field.GetValue(par.Dimens));
        }
    }
}

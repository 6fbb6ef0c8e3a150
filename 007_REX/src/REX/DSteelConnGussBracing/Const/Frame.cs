/*
 * Groups integer codes for bars, bolts, column stiffeners and column additions as enums nested in
 * a subclass of ConstFrameBasic.
 */
using REX.DSteelCommon.ConstFrmls;
using System;

namespace REX.DSteelConnGussBracing.Const
{
    public class Frame : ConstFrameBasic
    {
        // Bars
        public enum BarDatabGeomType
        {
            /// <summary>
            /// Numbering starts at 1, so Plate is 1, HFrame is 4 and NumberOf is 5.
            /// </summary>
            Plate = 1,
            Circular,
            Rectangular,
            HFrame,
            NumberOf
        }
        // Bolts
        public enum BoltDatabType
        {
            /// <summary>
            /// Also starts at 1, so FullThreaded is 2 and NumberOf is 3.
            /// </summary>
            PartialThreaded = 1,
            FullThreaded,
            NumberOf
        }
        // Additional stiffeners of the column
        public enum AddStiffColType
        {
            /// <summary>
            /// None is 0, so a default-initialized value of this type reads as None.
            /// </summary>
            None = 0,
            Left,
            Right,
            Double,
            Plate
        }
        // Additional eccenrticities for the column
        public enum ArgAddType
        {
            /// <summary>
            /// Zero-based, unlike the bar codes, so HFrame is 6.
            /// </summary>
            Circular = 0,
            Circular_Diameter2,
            Rectangular,
            Rectangular_Width2,
            Plate,
            Plate_Width2,
            HFrame
        }
    }
}

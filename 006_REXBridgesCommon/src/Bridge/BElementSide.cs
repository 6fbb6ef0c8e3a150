using System;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Represents a BElement side.
    /// </summary>
    public enum BElementSide
    {
        /// <summary>
        /// Represents the center of a BElement.
        /// </summary>
        Center = BElementSides.Center,
        /// <summary>
        /// Represents the left side of a BElement.
        /// </summary>
        Left = BElementSides.Center | BElementSides.Left,
        /// <summary>
        /// Represents the right side of a BElement.
        /// </summary>
        Right = BElementSides.Center | BElementSides.Right,
        /// <summary>
        /// Represents the left inner side of a BElement.
        /// </summary>
        LeftInner = BElementSides.Inner | Left,
        /// <summary>
        /// Represents the right inner side of a BElement.
        /// </summary>
        RightInner = BElementSides.Inner | Right,
        /// <summary>
        /// Represents the left outer side of a BElement.
        /// </summary>
        LeftOuter = BElementSides.Outer | Left,
        /// <summary>
        /// Represents the right outer side of a BElement.
        /// </summary>
        RightOuter = BElementSides.Outer | Right,
        /// <summary>
        /// Represents the inner side of a BElement.
        /// </summary>
        Inner = BElementSides.Inner | BElementSides.Center,
        /// <summary>
        /// Represents the outer side of a BElement.
        /// </summary>
        Outer = BElementSides.Outer | BElementSides.Center,
        /// <summary>
        /// Represents the front side of a BElement.
        /// </summary>
        Front = BElementSides.Center | BElementSides.Front,
        /// <summary>
        /// Represents the back side of a BElement.
        /// </summary>
        Back = BElementSides.Center | BElementSides.Back,
        /// <summary>
        /// Represents the front left side of a BElement.
        /// </summary>
        FrontLeft = BElementSides.Front | Left,
        /// <summary>
        /// Represents the front right side of a BElement.
        /// </summary>
        FrontRight = BElementSides.Front | Right,
        /// <summary>
        /// Represents the back left side of a BElement.
        /// </summary>
        BackLeft = BElementSides.Back | Left,
        /// <summary>
        /// Represents the back right side of a BElement.
        /// </summary>
        BackRight = BElementSides.Back | Right,
        /// <summary>
        /// Represents the top of a BElement.
        /// </summary>
        Top = BElementSides.Center | BElementSides.Top,
        /// <summary>
        /// Represents the bottom of a BElement.
        /// </summary>
        Bottom = BElementSides.Center | BElementSides.Bottom,
        /// <summary>
        /// Represents the horizontal plane of a BElement.
        /// </summary>
        Horizontal = BElementSides.Center | BElementSides.Horizontal,
        /// <summary>
        /// Represents the vertical plane of a BElement.
        /// </summary>
        Vertical = BElementSides.Center | BElementSides.Vertical,
        /// <summary>
        /// Represents the alignment of a BElement.
        /// </summary>
        Tangent = BElementSides.Center | BElementSides.Tangent,
        /// <summary>
        /// Represents the cross-section of a BElement.
        /// </summary>
        Cross = BElementSides.Center | BElementSides.Cross,
        /// <summary>
        /// Represents the plane of a BElement.
        /// </summary>
        Plane = BElementSides.Center | BElementSides.Plane,
        /// <summary>
        /// Represents the left vertical plane of a BElement.
        /// </summary>
        LeftVertical = Left | Vertical,
        /// <summary>
        /// Represents the right vertical plane of a BElement.
        /// </summary>
        RightVertical = Right | Vertical,
        /// <summary>
        /// Represents the front vertical plane of a BElement.
        /// </summary>
        FrontVertical = Front | Vertical,
        /// <summary>
        /// Represents the back vertical plane of a BElement.
        /// </summary>
        BackVertical = Back | Vertical,
        /// <summary>
        /// Represents the top horizontal plane of a BElement.
        /// </summary>
        TopHorizontal = Top | Horizontal,
        /// <summary>
        /// Represents the bottom horizontal plane of a BElement.
        /// </summary>
        BottomHorizontal = Bottom | Horizontal,
        /// <summary>
        /// Represents the tangent horizontal plane of a BElement.
        /// </summary>
        TangentHorizontal = Tangent | Horizontal,
        /// <summary>
        /// Represents the cross vertical plane of a BElement.
        /// </summary>
        CrossVertical = Cross | Vertical,
        /// <summary>
        /// Represents the plane vertical plane of a BElement.
        /// </summary>
        PlaneVertical = Tangent | Vertical,
        Both = Center
    }
    /// <summary>
    /// Represents the sides of a BElement.
    /// </summary>
    [Flags]
    public enum BElementSides
    {
        /// <summary>
        /// Represents the center of a BElement.
        /// </summary>
        Center = 0,
        /// <summary>
        /// Represents the inner side of a BElement.
        /// </summary>
        Inner = 0x1,
        /// <summary>
        /// Represents the outer side of a BElement.
        /// </summary>
        Outer = 0x2,
        /// <summary>
        /// Represents the left side of a BElement.
        /// </summary>
        Left = 0x10,
        /// <summary>
        /// Represents the right side of a BElement.
        /// </summary>
        Right = 0x20,
        /// <summary>
        /// Represents the front side of a BElement.
        /// </summary>
        Front = 0x100,
        /// <summary>
        /// Represents the back side of a BElement.
        /// </summary>
        Back = 0x200,
        /// <summary>
        /// Represents the top side of a BElement.
        /// </summary>
        Top = 0x1000,
        /// <summary>
        /// Represents the bottom side of a BElement.
        /// </summary>
        Bottom = 0x2000,
        /// <summary>
        /// Represents the horizontal plane of a BElement.
        /// </summary>
        Horizontal = 0x10000,
        /// <summary>
        /// Represents the vertical plane of a BElement.
        /// </summary>
        Vertical = 0x20000,
        /// <summary>
        /// Represents the tangent alignment of a BElement.
        /// </summary>
        Tangent = 0x100000,
        /// <summary>
        /// Represents the cross-section of a BElement.
        /// </summary>
        Cross = 0x200000,
        /// <summary>
        /// Represents the plane of a BElement.
        /// </summary>
        Plane = 0x400000
    }
}

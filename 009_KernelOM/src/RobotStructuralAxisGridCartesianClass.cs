/*
 * Wraps a COM Cartesian axis grid that has a Save call and a relative-origin setting, written and
 * read through a matching pair of methods.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("035DFE89-456A-4E84-9150-5CD54F588D55")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotStructuralAxisGridCartesianClass : IRobotStructuralAxisGridCartesian, RobotStructuralAxisGridCartesian
    {
                // Methods:
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void Save();
        /// <summary>
        /// _set switches the relative mode on or off; x, y and z default to 0, so
        /// SetRelativeToPoint(true) sends the point (0, 0, 0).
        /// </summary>
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetRelativeToPoint([In] bool _set, [In] double _x = 0, [In] double _y = 0, [In] double _z = 0);
        /// <summary>
        /// The point is returned through out parameters, and the bool result comes back separately
        /// from the server.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern bool GetRelativeToPoint(out double _x, out double _y, out double _z);
    }
}

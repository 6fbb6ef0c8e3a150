/*
 * Wraps a COM storey object with two ways to set its vertical extent: by top level or by height.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B034F4C6-3338-4BAE-8E40-59CD5F4CB738")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotStoreyClass : IRobotStorey, RobotStorey
    {
                // Methods:
        [DispId(1610743822)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void SetTopLevel([In] double _top_level, [In] bool _affect_geometry = true);
        /// <summary>
        /// Here too _affect_geometry defaults to true, and the C# compiler inserts that default at
        /// the call site, so SetHeight(3.0) sends 3.0 and true to the server.
        /// </summary>
        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetHeight([In] double _height, [In] bool _affect_geometry = true);
    }
}

/*
 * Wraps a COM storey selection that can be cleared, filled completely with AddAll, or edited one
 * storey at a time. Its contents can be read back as storey numbers or as names.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("44ED1567-8F54-441D-9962-33985535689A")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotStoreySelectionClass : IRobotStoreySelection, RobotStoreySelection
    {
                // Methods:
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void Clear();
        /// <summary>
        /// The storey argument is marshaled as a VARIANT, so a caller may pass any value a VARIANT
        /// can hold; which kinds the server accepts is decided there.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Add([In, MarshalAs(UnmanagedType.Struct)] object _storey);
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object _storey);
        /// <summary>
        /// With no MarshalAs, the returned arrays use default COM interop marshaling, which
        /// converts the server's SAFEARRAY into a new managed array.
        /// </summary>
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int[] GetNumbers();
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern string[] GetNames();
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddAll();
    }
}

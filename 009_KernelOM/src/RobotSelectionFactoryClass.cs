/*
 * Wraps a COM factory coclass whose methods each return a selection interface obtained from the
 * server. Most members take an IRobotObjectType to choose which kind of object the selection
 * covers, while CreateMulti takes nothing and returns a RobotMultiSelection. Each result comes
 * back as a COM interface pointer wrapped for .NET, so callers go on to use it through the
 * RobotSelection methods of the companion class.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA40A-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotSelectionFactoryClass : IRobotSelectionFactory, RobotSelectionFactory
    {
                // Methods:
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotSelection Create([In] IRobotObjectType object_type);
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotMultiSelection CreateMulti();
        /// <summary>
        /// Create and Get have the same parameter and return types, so the compiler cannot tell the
        /// two calls apart; what separates them is defined in the COM server.
        /// </summary>
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection Get([In] IRobotObjectType obj_type);
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection CreateFull([In] IRobotObjectType obj_type);
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection CreatePredefined([In] IRobotPredefinedSelection predefined_sel);
        /// <summary>
        /// The label name travels as a BSTR, and the lookup is narrowed by both an object type and
        /// a label type.
        /// </summary>
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotSelection CreateByLabel([In] IRobotObjectType _obj_type, [In] IRobotLabelType _label_type, [In, MarshalAs(UnmanagedType.BStr)] string _label_name);
        /// <summary>
        /// This identifies the storey by a name string, whereas RobotStoreyResultServer takes
        /// storey integers.
        /// </summary>
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotSelection CreateByStorey([In] IRobotObjectType _obj_type, [In, MarshalAs(UnmanagedType.BStr)] string _storey);
    }
}

/*
 * Wraps a native support-data object whose extern methods read and write state per
 * IRobotNodeSupportFixingDirection value. IsFixed, GetOneDir and GetAdvanced return values
 * marshalled as I4, so native 32-bit values pass through unchanged. Each setter has a matching
 * reader.
 */
namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("B3DCA3AF-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotNodeSupportDataClass : RobotNodeSupportData, IRobotNodeSupportData
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.I4)]
        [DispId(0x60020030)]
        public virtual extern int IsFixed([In] IRobotNodeSupportFixingDirection _direction);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020031)]
        public virtual extern void SetFixed([In] IRobotNodeSupportFixingDirection _direction, [In] int @fixed);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020032)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern IRobotNodeSupportOneDirectionFixingType GetOneDir([In] IRobotNodeSupportFixingDirection _direction);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020033)]
        public virtual extern void SetOneDir([In] IRobotNodeSupportFixingDirection _direction, [In] IRobotNodeSupportOneDirectionFixingType how_blocked);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020034)]
        public virtual extern void SetAdvanced([In] IRobotAdvancedSupportType _type, [In] double _b, [In] double _h);
        /// <summary>
        /// Returns the type and writes _b and _h through out parameters, the same pair SetAdvanced
        /// takes in. Callers must supply a variable for each.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.I4)]
        [DispId(0x60020035)]
        public virtual extern IRobotAdvancedSupportType GetAdvanced(out double _b, out double _h);
    }
}

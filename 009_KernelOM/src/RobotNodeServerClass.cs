/*
 * Wraps a native COM object for nodes through extern methods that the runtime forwards to the
 * object behind the class GUID. Single nodes are addressed by integer number. Groups are passed as
 * a RobotSelection interface, and results come back as COM collection, array or data interfaces
 * rather than .NET types. The DispIds fall into a 0x60020000 range and a 0x60030000 range, and the
 * members are declared in that order.
 */
namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("B3DCA3AD-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotNodeServerClass : RobotNodeServer, IRobotNodeServer
    {
        /// <summary>
        /// The result is an int, not a bool, so callers compare it with zero instead of testing a
        /// flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020000)]
        public virtual extern int Exist([In] int obj_num);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotDataObject Get([In] int obj_num);
        /// <summary>
        /// The selection goes across as an interface pointer, and the returned IRobotCollection is
        /// another COM object, not a .NET list.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020002)]
        public virtual extern IRobotCollection GetMany([MarshalAs(UnmanagedType.Interface), In] RobotSelection obj_sel);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection GetAll();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020004)]
        public virtual extern void Delete([In] int obj_num);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020005)]
        public virtual extern void DeleteMany([In, MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020006)]
        public virtual extern void SetLabel([In, MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel, [In] IRobotLabelType lab_type, [In, MarshalAs(UnmanagedType.BStr)] string lab_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        public virtual extern void RemoveLabel([In, MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel, [In] IRobotLabelType lab_type);
        /// <summary>
        /// Takes the number and three coordinates by value and returns nothing. A failing HRESULT
        /// therefore reaches managed code only as an exception raised by the interop layer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        public virtual extern void Create([In] int num, [In] double _x, [In] double _y, [In] double _z);
        /// <summary>
        /// Takes a unique id and returns an int; GetUniqueId goes the other way, from a node number
        /// to an int id.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern int FindWithId([In] int unique_id);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        public virtual extern void SetEmitter([In, MarshalAs(UnmanagedType.Interface)] RobotSelection node_sel, [MarshalAs(UnmanagedType.Interface), In] RobotEmitter emit);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern void RemoveEmitter([In, MarshalAs(UnmanagedType.Interface)] RobotSelection node_sel);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        public virtual extern bool IsCalc([In] int _node_num);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection GetUserNodes();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection GetCalcNodes();
        /// <summary>
        /// Here the node selection is a BSTR string, unlike GetMany and DeleteMany, which take a
        /// RobotSelection object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6003000b)]
        public virtual extern IRobotNumbersArray GetConnectedBars([In, MarshalAs(UnmanagedType.BStr)] string _node_sel);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000c)]
        public virtual extern bool HasCalcSupport([In] int _node_number);
        /// <summary>
        /// Returns a RobotNodeSupportData interface, the type implemented by
        /// RobotNodeSupportDataClass, whose per-direction getters read the support. HasCalcSupport
        /// answers the same node number with a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6003000d)]
        public virtual extern RobotNodeSupportData GetCalcSupport([In] int _node_number);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000e)]
        public virtual extern int GetUniqueId([In] int _node_num);
    }
}

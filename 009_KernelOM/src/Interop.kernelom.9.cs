/*
 * Declares runtime-callable wrapper classes for native COM classes, each bound by its Guid to a
 * coclass and implementing the managed interfaces that class exposes. Every method is extern with
 * MethodImplOptions.InternalCall, so it has no managed body: the runtime forwards each call to the
 * COM object and marshals BSTR strings, interface pointers, IDispatch results and out parameters
 * as the attributes describe. Several classes share shapes: the collection wrappers expose only an
 * indexed Get, the label-bearing objects repeat the same label members, and the two serializable
 * containers add Write and Read over a stream passed as IUnknown. Objects pass between wrappers,
 * as numbers arrays feed mesh base points, operations feed the modification classes and selections
 * go into and out of objects.
 */
namespace KernelOM
{
    /// <summary>
    /// ClassInterface((short)0) is ClassInterfaceType.None, so no class interface is generated and
    /// callers reach the object only through the interfaces listed. Each listed interface is mapped
    /// by the runtime onto the native object found through the Guid.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("506DF347-CD17-46BE-9D47-283942B33282")]
    public class RobotNonlinearLinkServerClass : KernelOM.IRobotNonlinearLinkServer, KernelOM.RobotNonlinearLinkServer
    {
        /// <summary>
        /// Passes _idx straight to the native server with no managed range check. The returned
        /// interface pointer is wrapped as a RobotNonlinearLink.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotNonlinearLink Get([System.Runtime.InteropServices.In] int _idx);
        /// <summary>
        /// The name crosses as a BSTR and the new link comes back as an interface pointer. A
        /// failing HRESULT from the native side surfaces as a managed exception, because no
        /// PreserveSig is declared.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020002)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotNonlinearLink Create(
            [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            string _name);
        /// <summary>
        /// Takes the same BSTR name that Create accepts and returns an int, the same type that Get
        /// and Remove take as their index parameter.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        public virtual extern int Find([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string _name);
        /// <summary>
        /// Returns nothing, so the only failure signal a caller can see is an exception raised from
        /// the COM call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020004)]
        public virtual extern void Remove([System.Runtime.InteropServices.In] int _idx);
    }

    /// <summary>
    /// Carries no TypeLibType attribute, unlike RobotNumbersArrayInProcClass below. Both classes
    /// implement IRobotNumbersArray with the same three members and dispatch ids, so code typed
    /// against that interface can hold either one.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("B3DCA37D-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotNumbersArrayClass : KernelOM.IRobotNumbersArray, KernelOM.RobotNumbersArray
    {
        /// <summary>
        /// Count is forwarded unchecked. Whatever a zero or negative value means is left to the
        /// native array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        public virtual extern void SetSize([System.Runtime.InteropServices.In] int Count);
        /// <summary>
        /// Returns the stored int at idx. No bounds check happens on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020002)]
        public virtual extern int Get([System.Runtime.InteropServices.In] int idx);
        /// <summary>
        /// Writes val at idx. Like Get, it relies entirely on the native object to judge whether
        /// idx fits the size set earlier.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        public virtual extern void Set([System.Runtime.InteropServices.In] int idx, [System.Runtime.InteropServices.In] int val);
    }

    /// <summary>
    /// TypeLibType((short)2) is TypeLibTypeFlags.FCanCreate, marking the coclass as creatable.
    /// Besides the array members it implements IRobotSerializable, adding Write and Read.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("61CAFB31-3E84-46F0-8B69-A962D11BFD05")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.TypeLibType((short)2)]
    public class RobotNumbersArrayInProcClass : KernelOM.IRobotNumbersArray, KernelOM.RobotNumbersArrayInProc, KernelOM.IRobotSerializable
    {
        /// <summary>
        /// Same dispatch id and signature as RobotNumbersArrayClass.SetSize, so late-bound callers
        /// address both classes identically.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        public virtual extern void SetSize([System.Runtime.InteropServices.In] int Count);
        /// <summary>
        /// Same dispatch id and signature as RobotNumbersArrayClass.Get.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020002)]
        public virtual extern int Get([System.Runtime.InteropServices.In] int idx);
        /// <summary>
        /// Same dispatch id and signature as RobotNumbersArrayClass.Set.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        public virtual extern void Set([System.Runtime.InteropServices.In] int idx, [System.Runtime.InteropServices.In] int val);
        /// <summary>
        /// The destination stream is marshalled as a plain IUnknown, so any COM object reference
        /// can be passed and the native side decides what it accepts. The bool result is returned
        /// as the native code produced it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Write(
            [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
            object _dest_stream);
        /// <summary>
        /// Mirrors Write, taking the source stream as IUnknown. The bool result comes back
        /// unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Read(
            [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
            object _source_stream);
    }

    /// <summary>
    /// Exposes only Get, returning an int per index. Nothing in this wrapper adds, removes or sizes
    /// elements.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("B3DCA37F-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotNumbersCollectionClass : KernelOM.IRobotNumbersCollection, KernelOM.RobotNumbersCollection
    {
        /// <summary>
        /// idx goes to the native collection unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        public virtual extern int Get([System.Runtime.InteropServices.In] int idx);
    }

    /// <summary>
    /// Maps int keys to int values and is serializable through IRobotSerializable.
    /// TypeLibType((short)2) marks it creatable, like the in-process numbers array.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("041A8293-639A-4B5C-9268-4EB46510F9A1")]
    [System.Runtime.InteropServices.TypeLibType((short)2)]
    public class RobotNumbersDictionaryClass : KernelOM.IRobotNumbersDictionary, KernelOM.RobotNumbersDictionary, KernelOM.IRobotSerializable

    {
        /// <summary>
        /// Stores _value under _key. Whether an existing key is overwritten or duplicated is
        /// decided by the native dictionary.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        public virtual extern void Set([System.Runtime.InteropServices.In] int _key, [System.Runtime.InteropServices.In] int _value);
        /// <summary>
        /// Looks up by key rather than by position and returns an int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020002)]
        public virtual extern int Find([System.Runtime.InteropServices.In] int _key);
        /// <summary>
        /// Removes by key. Its result is void, so a missing key is not reported through a return
        /// value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        public virtual extern void Delete([System.Runtime.InteropServices.In] int _key);
        /// <summary>
        /// Reads by position instead of key and fills both out parameters, so a caller can walk
        /// every pair by index. C# requires both out variables at each call site.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020004)]
        public virtual extern void Get([System.Runtime.InteropServices.In] int _idx, out int _key, out int _value);
        /// <summary>
        /// Combines lookup and read in one call: the key goes in, the value comes back through
        /// _value and an int is returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020005)]
        public virtual extern int FindGet([System.Runtime.InteropServices.In] int _key, out int _value);
        /// <summary>
        /// Same stream contract as RobotNumbersArrayInProcClass.Write: an IUnknown destination and
        /// a bool result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Write(
            [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
            object _dest_stream);
        /// <summary>
        /// Same stream contract as RobotNumbersArrayInProcClass.Read.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Read(
            [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
            object _source_stream);
    }

    /// <summary>
    /// Combines label handling with a local X-direction setting. Its dispatch ids begin at
    /// 0x60020004 rather than 0x60020001, so late-bound callers must use the ids declared here.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("B3DCA426-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjAttributesClass : KernelOM.IRobotObjAttributes, KernelOM.RobotObjAttributes
    {
        /// <summary>
        /// The label type selects which kind of label is set, and the name crosses as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020004)]
        public virtual extern void SetLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string lab_name);
        /// <summary>
        /// Returns an int rather than a bool, so callers compare the number instead of treating it
        /// as a managed boolean.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020005)]
        public virtual extern int HasLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// The native BSTR is turned into a managed string on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetLabelName([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Removes the label of the given type. It returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020007)]
        public virtual extern void RemoveLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Returns the labels as an IRobotCollection interface pointer, whose items the collection
        /// wrappers below reach through Get.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020008)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotCollection GetLabels();
        /// <summary>
        /// Takes a definition type plus three doubles. How the three numbers are read depends on
        /// def_type and is handled natively.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020009)]
        public virtual extern void SetDirX([System.Runtime.InteropServices.In] KernelOM.IRobotObjLocalXDirDefinitionType def_type, [System.Runtime.InteropServices.In] double _x, [System.Runtime.InteropServices.In] double _y, [System.Runtime.InteropServices.In] double _z);
        /// <summary>
        /// Round-trips SetDirX: the definition type is the return value, and the three components
        /// come back through out parameters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x6002000A)]
        public virtual extern KernelOM.IRobotObjLocalXDirDefinitionType GetDirX(out double _x, out double _y, out double _z);
    }

    /// <summary>
    /// Edge wrapper with the same label members as the attributes class, in a different dispatch-id
    /// order, plus three ways to divide the edge.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("B3DCA425-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjEdgeClass : KernelOM.IRobotObjEdge, KernelOM.RobotObjEdge
    {
        /// <summary>
        /// Same int-returning contract as RobotObjAttributesClass.HasLabel.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        public virtual extern int HasLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Label name crosses as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020002)]
        public virtual extern void SetLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string lab_name);
        /// <summary>
        /// Returns the whole label object as an interface, where GetLabelName returns only its name
        /// string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotLabel GetLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// BSTR result is marshalled to a managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020004)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetLabelName([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Removes the label of the given type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020005)]
        public virtual extern void RemoveLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Returns all labels as an IRobotCollection.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotCollection GetLabels();
        /// <summary>
        /// _only_gen_nodes defaults to false, so DivideN(4) sends _n = 4 and false. The default is
        /// applied by the C# compiler at the call site, not by the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020007)]
        public virtual extern void DivideN([System.Runtime.InteropServices.In] int _n, [System.Runtime.InteropServices.In] bool _only_gen_nodes = false);
        /// <summary>
        /// Both flags default to false, so Divide(0.5) sends 0.5, false, false. The _relative flag
        /// is the only input that changes how _x is read.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020008)]
        public virtual extern void Divide([System.Runtime.InteropServices.In] double _x, [System.Runtime.InteropServices.In] bool _relative = false, [System.Runtime.InteropServices.In] bool _only_gen_node = false);
        /// <summary>
        /// Takes a coordinate value and an axis enum. _only_gen_node defaults to false, as in the
        /// other divide methods.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020009)]
        public virtual extern void DivideByPlane([System.Runtime.InteropServices.In] double _val, [System.Runtime.InteropServices.In] KernelOM.IRobotGeoCoordinateAxis _axis, [System.Runtime.InteropServices.In] bool _only_gen_node = false);
    }

    /// <summary>
    /// Collection wrapper that implements IRobotCollection, so it can be handed anywhere that
    /// interface is expected.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("B3DCA42D-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjEdgeCollectionClass : KernelOM.IRobotCollection, KernelOM.RobotObjEdgeCollection
    {
        /// <summary>
        /// Dispatch id 2, shared by every collection Get in this file. The item comes back as
        /// IDispatch in a plain object, so callers cast it to the interface they expect.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(2)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Get([System.Runtime.InteropServices.In] int idx);
    }

    /// <summary>
    /// TypeLibType((short)0x10) is TypeLibTypeFlags.FHidden, so type-library browsers hide this
    /// coclass. Calls are not affected.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType((short)0x10)]
    [System.Runtime.InteropServices.Guid("B3DCA42F-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjLabelColClass : KernelOM.IRobotCollection, KernelOM.RobotObjLabelCol
    {
        /// <summary>
        /// Same IDispatch-returning Get as the edge collection. The element type is known only
        /// after a cast.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(2)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Get([System.Runtime.InteropServices.In] int idx);
    }

    /// <summary>
    /// Mesh wrapper whose base points are exchanged as IRobotNumbersArray, the interface both
    /// numbers array classes above implement.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("50F1D291-88EE-45A2-B93A-E18AEA3E1967")]
    public class RobotObjMeshClass : KernelOM.IRobotObjMesh, KernelOM.RobotObjMesh
    {
        /// <summary>
        /// Takes and returns nothing, so any outcome is visible only through the object's other
        /// members or an exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        public virtual extern void Generate();
        /// <summary>
        /// Like Generate, it takes and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020004)]
        public virtual extern void Remove();
        /// <summary>
        /// Fills two doubles and a BSTR string through out parameters. The last two inputs are
        /// optional: GetQuality(out a, out b, out s) sends precision 0.5 and the declared default
        /// string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        public virtual extern void GetQuality(out double _out_q1, out double _out_q2, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] out string _out_fes, [System.Runtime.InteropServices.In] double _in_precision = 0.5, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string _in_objs = "");
        /// <summary>
        /// Accepts any IRobotNumbersArray, so either numbers array class can be passed in. The
        /// array is marshalled as an interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020007)]
        public virtual extern void SetBasePoints([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.IRobotNumbersArray _model_points);
        /// <summary>
        /// Returns the base points as an IRobotNumbersArray interface, read back through its Get.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020008)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotNumbersArray GetBasePoints();
    }

    /// <summary>
    /// Extrusion modification with the same Clear and Add members and dispatch ids as the lathe and
    /// pyramid classes.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("B3DCA41E-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjModifExtrusionClass : KernelOM.IRobotObjModifExtrusion, KernelOM.RobotObjModifExtrusion
    {
        /// <summary>
        /// Takes and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        public virtual extern void Clear();
        /// <summary>
        /// The operation is passed as an IRobotObjOperation interface pointer. Calling Clear and
        /// then Add repeatedly rebuilds the operation list.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020007)]
        public virtual extern void Add([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.IRobotObjOperation operation);
    }

    /// <summary>
    /// Lathe modification sharing Clear and Add with the extrusion class.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("B3DCA41F-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotObjModifLatheClass : KernelOM.IRobotObjModifLathe, KernelOM.RobotObjModifLathe
    {
        /// <summary>
        /// Same dispatch id as the extrusion Clear.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        public virtual extern void Clear();
        /// <summary>
        /// Same signature and dispatch id as the extrusion Add.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020007)]
        public virtual extern void Add([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.IRobotObjOperation operation);
    }

    /// <summary>
    /// Pyramid modification that adds a point list on top of the shared Clear and Add.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("B3DCA420-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotObjModifPyramidClass : KernelOM.IRobotObjModifPyramid, KernelOM.RobotObjModifPyramid
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        public virtual extern void Clear();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020007)]
        public virtual extern void Add([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.IRobotObjOperation operation);
        /// <summary>
        /// Both arguments are RobotGeoPoint3D interface pointers: a point and a factor given in the
        /// same three-coordinate type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030002)]
        public virtual extern void AddPoint([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotGeoPoint3D Point, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotGeoPoint3D _factor);
        /// <summary>
        /// Separate from Clear, with its own dispatch id, so points and operations are cleared
        /// independently.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030003)]
        public virtual extern void ClearPoints();
    }

    /// <summary>
    /// Same IDispatch-returning Get as the other collection wrappers.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("B3DCA42C-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjModificationCollectionClass : KernelOM.IRobotCollection, KernelOM.RobotObjModificationCollection
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(2)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Get([System.Runtime.InteropServices.In] int idx);
    }

    /// <summary>
    /// General object wrapper combining label members with part access, geometry measures,
    /// finite-element data and hosted-object selections.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    [System.Runtime.InteropServices.Guid("B3DCA42A-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotObjObjectClass : KernelOM.IRobotObjObject, KernelOM.RobotObjObject
    {
        /// <summary>
        /// The label name crosses as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020001)]
        public virtual extern void SetLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string lab_name);
        /// <summary>
        /// Returns an int, matching the other HasLabel members.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020002)]
        public virtual extern int HasLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Removes the label of the given type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020003)]
        public virtual extern void RemoveLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Returns the label name as a managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020004)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetLabelName([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Returns the label as an IRobotLabel interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020005)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotLabel GetLabel([System.Runtime.InteropServices.In] KernelOM.IRobotLabelType lab_type);
        /// <summary>
        /// Returns all labels as an IRobotCollection.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60020006)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotCollection GetLabels();
        /// <summary>
        /// Returns an enum value, passed by value as its underlying integer, so no MarshalAs
        /// attribute is needed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030002)]
        public virtual extern KernelOM.IRobotObjPartType GetPartType([System.Runtime.InteropServices.In] int part_num);
        /// <summary>
        /// Returns the part at _part_num as an IRobotObjPart interface pointer, with no managed
        /// index check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030003)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.IRobotObjPart GetPart([System.Runtime.InteropServices.In] int _part_num);
        /// <summary>
        /// Takes and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030004)]
        public virtual extern void Initialize();
        /// <summary>
        /// Takes and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030005)]
        public virtual extern void Update();
        /// <summary>
        /// Returns a double computed by the native object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x6003000E)]
        public virtual extern double CalcArea();
        /// <summary>
        /// Returns a double computed by the native object, like CalcArea.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x6003000F)]
        public virtual extern double CalcVol();
        /// <summary>
        /// Returns nothing. The caller supplies the RobotFiniteElementDataSet, which is passed in
        /// as an interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030013)]
        public virtual extern void GetFiniteElemsData([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotFiniteElementDataSet _ret_data);
        /// <summary>
        /// Returns the hosted objects as a RobotSelection interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030018)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotSelection GetHostedObjects();
        /// <summary>
        /// Takes the same RobotSelection type that GetHostedObjects returns, so a selection read
        /// from one object can be passed to another.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x60030019)]
        public virtual extern void SetHostedObjects(
            [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            KernelOM.RobotSelection _obj_sel);
    }

    /// <summary>
    /// Last collection wrapper. Like the others, its items come back as IDispatch objects.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("B3DCA432-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterface((short)0)]
    public class RobotObjObjectCollectionClass : KernelOM.IRobotCollection, KernelOM.RobotObjObjectCollection
    {
        /// <summary>
        /// Dispatch id 2 again. Callers cast the returned object to the interface they expect.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(2)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Get([System.Runtime.InteropServices.In] int idx);
    }
}

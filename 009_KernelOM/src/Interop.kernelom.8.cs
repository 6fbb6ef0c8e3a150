/*
 * Binds a group of COM classes into .NET so managed code can create and call them. Each class
 * carries ComImport and a Guid, so constructing it with new asks COM to create the object
 * registered under that class identifier. Each extern InternalCall method has no managed body; the
 * runtime routes the call to the COM object through the interface that declares the member. The
 * classes keep no managed state: all state lives in the COM objects, and interface objects
 * returned by one call are handed as arguments to others. Strings cross as BSTRs, and a failing
 * HRESULT from the server surfaces as an exception rather than a return code.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None stops the runtime from exposing an automatic class interface, so the
    /// COM side reaches these members only through the listed interfaces. Their layouts and DispIds
    /// must match what the server registers under this Guid, or calls land on the wrong member.
    /// </summary>
    [Guid("B3DCA411-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotGeoPoint3DClass : IRobotGeoPoint3D, RobotGeoPoint3D
    {
        /// <summary>
        /// The three coordinates come back through out parameters in a single call, so C# requires
        /// the caller to supply a variable for each of them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020006)]
        public virtual extern void Get(out double _x, out double _y, out double _z);
        /// <summary>
        /// The parameters are in the same x, y, z order as Get. All three are plain doubles, so
        /// passing them positionally in another order compiles but silently swaps axes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        public virtual extern void Set([In] double _x, [In] double _y, [In] double _z);
    }

    [Guid("B3DCA41C-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotGeoPoint3DCollectionClass : IRobotCollection, RobotGeoPoint3DCollection
    {
        /// <summary>
        /// The item is marshalled as an IDispatch pointer and typed as object, so the caller casts
        /// it to the interface it expects. If the COM object does not support that interface, the
        /// cast throws InvalidCastException.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(2)]
        public virtual extern object Get([In] int idx);
    }

    [Guid("B3DCA417-DBD7-11D4-B89F-0050DA76755E")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotGeoPolylineClass : IRobotGeoPolyline, RobotGeoPolyline
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        public virtual extern void Initialize();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern void Clear();
        /// <summary>
        /// The segment crosses as a COM interface pointer, so the argument must be a COM object or
        /// a managed type implementing the segment interface; a null reference is passed as a null
        /// pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern void Add([In, MarshalAs(UnmanagedType.Interface)] RobotGeoSegment segment);
    }

    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B3DCA415-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotGeoSegmentArcClass : IRobotGeoSegmentArc, RobotGeoSegmentArc
    {
        /// <summary>
        /// Both points are passed as COM interface pointers in P1, P2 order. They are typically
        /// point objects whose coordinates were assigned through the point class's Set.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern void Set([In, MarshalAs(UnmanagedType.Interface)] RobotGeoPoint3D P1, [In, MarshalAs(UnmanagedType.Interface)] RobotGeoPoint3D P2);
    }

    [Guid("B3DCA41B-DBD7-11D4-B89F-0050DA76755E")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotGeoSegmentCollectionClass : IRobotCollection, RobotGeoSegmentCollection
    {
        /// <summary>
        /// Like the point collection's Get, this returns a late-bound IDispatch object that the
        /// caller casts to the segment interface it needs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Get([In] int idx);
    }

    [Guid("EF1C9A6B-E8A5-4624-8D36-C078C7018938")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotGroupClass : IRobotGroup, RobotGroup
    {
        /// <summary>
        /// The selection comes back as a COM interface, so calls on it go straight to the server
        /// without an IDispatch lookup.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection CreateSelection();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020009)]
        public virtual extern IRobotCollection CreateCollection();
        /// <summary>
        /// Read and Store take no arguments and return nothing, so any failure reaches the caller
        /// only as an exception raised from the HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000a)]
        public virtual extern void Read();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000b)]
        public virtual extern void Store();
    }

    [Guid("6531CFB3-9744-4D0A-9012-28B868D14FA3")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotGroupObjectServerClass : IRobotGroupObjectServer, RobotGroupObjectServer
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020000)]
        public virtual extern int GroupSelected();
        /// <summary>
        /// The three selection strings are marshalled as BSTRs. The bool crosses as a COM
        /// VARIANT_BOOL. Its default of true is compiled into each calling site, so changing it
        /// here affects callers only after they are recompiled.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        public virtual extern int GroupGiven([In, MarshalAs(UnmanagedType.BStr)] string _object_sel, [In, MarshalAs(UnmanagedType.BStr)] string _fe_sel, [In, MarshalAs(UnmanagedType.BStr)] string _node_sel, [In] bool _auto_include = true);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern int FindFirst();
        /// <summary>
        /// FindNext takes an int rather than an object. The handle it works with is therefore a
        /// plain number that callers carry between calls, not a COM reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern int FindNext([In] int _prev_group_obj);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020004)]
        public virtual extern void Explode([In] int _group_obj);
        /// <summary>
        /// The server allocates the three out BSTRs. The marshaller copies each into a managed
        /// string and frees the native buffer, so callers never release them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020005)]
        public virtual extern void GetContents([In] int _group_obj, [MarshalAs(UnmanagedType.BStr)] out string _object_sel, [MarshalAs(UnmanagedType.BStr)] out string _fe_sel, [MarshalAs(UnmanagedType.BStr)] out string _node_sel);
    }

    [Guid("FD191199-58C7-4D21-BDA3-04721C5267EB")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotGroupServerClass : IRobotGroupServer, RobotGroupServer
    {
        /// <summary>
        /// Every member of this server takes the object type as its first argument, so counts,
        /// lookups, deletes and creates are scoped to that type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020000)]
        public virtual extern int GetCount([In] IRobotObjectType _obj_type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020001)]
        public virtual extern RobotGroup Get([In] IRobotObjectType _obj_type, [In] int _idx);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern int Find([In] IRobotObjectType _obj_type, [In, MarshalAs(UnmanagedType.BStr)] string _grp_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern void Delete([In] IRobotObjectType _obj_type, [In] int _idx);
        /// <summary>
        /// Only the type and name are required. The defaults for the selection list and color are
        /// fixed at each calling site by the compiler, like any C# optional parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020004)]
        public virtual extern int Create([In] IRobotObjectType _obj_type, [In, MarshalAs(UnmanagedType.BStr)] string _name, [In, MarshalAs(UnmanagedType.BStr)] string _sel_list = "", [In] int _color = 0);
    }

    [Guid("C628579A-775A-4ADA-B3BD-49E6A3E6023A")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotHtmlViewClass : IRobotHtmlView, RobotHtmlView
    {
        /// <summary>
        /// The bool result is separate from the HRESULT: a failing HRESULT throws, and the bool
        /// arrives only when the call itself succeeded. Callers therefore check the return value
        /// and handle COMException.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        public virtual extern bool LoadFromFile([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern bool SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
    }

    /// <summary>
    /// These TypeLibType flags are recorded as metadata copied from the type library. The managed
    /// runtime still creates the object by its Guid like any other ComImport class.
    /// </summary>
    [Guid("9526D7E3-D659-11D4-B89E-0050DA76755E")]
    [TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotKernelClass : IRobotKernel, RobotKernel
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        public virtual extern bool ProjectNew([In] IRobotProjectType _prj_type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020008)]
        public virtual extern bool ProjectOpen([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020009)]
        public virtual extern void ProjectSave();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000a)]
        public virtual extern void ProjectSaveAs([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        /// <summary>
        /// The extension is returned through IDispatch as object. The caller casts it or uses late
        /// binding, and a name the server does not recognize is reported by the server, not checked
        /// here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x6002000b)]
        public virtual extern object GetExtension([In, MarshalAs(UnmanagedType.BStr)] string _extmdl_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000d)]
        public virtual extern bool ProjectNewFromTemplate([In, MarshalAs(UnmanagedType.BStr)] string _tmpl_file);
    }

    /// <summary>
    /// This class exposes the same members and DispIds as RobotKernelClass and also implements
    /// IRobotKernel, but carries a different Guid. Code written against IRobotKernel works with
    /// either, and the class chosen decides which registered COM object is created.
    /// </summary>
    [Guid("D8C0A306-B408-4CAA-BFA5-7128E1980AF5")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotKernelInProcClass : IRobotKernel, RobotKernelInProc
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        public virtual extern bool ProjectNew([In] IRobotProjectType _prj_type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020008)]
        public virtual extern bool ProjectOpen([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020009)]
        public virtual extern void ProjectSave();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000a)]
        public virtual extern void ProjectSaveAs([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000b)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetExtension([In, MarshalAs(UnmanagedType.BStr)] string _extmdl_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000d)]
        public virtual extern bool ProjectNewFromTemplate([In, MarshalAs(UnmanagedType.BStr)] string _tmpl_file);
    }

    [Guid("1DC41BF3-DCCE-11D4-B8A0-0050DA76755E")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotKernelPreferencesClass : IRobotKernelPreferences, RobotKernelPreferences
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020000)]
        public virtual extern int GetLanguage([In] IRobotLanguage _lang_id);
        /// <summary>
        /// The directory comes back as a server-allocated BSTR that the marshaller converts to a
        /// managed string and frees.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDirectory([In] IRobotDirectory _rob_dir);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern void SetLanguage([In] IRobotLanguage _lang_id, [In] int _lang_num);
        /// <summary>
        /// SetDirectoryExt and GetDirectoryExt share the same extension key type, so a path written
        /// with one is addressed by the same key when read with the other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern void SetDirectoryExt([In] IRobotDirectoryExtension _dir_ext, [In, MarshalAs(UnmanagedType.BStr)] string _full_path);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020004)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDirectoryExt([In] IRobotDirectoryExtension _dir_ext);
    }

    /// <summary>
    /// Labels are addressed by a label type plus a name. Most members take both, so the same name
    /// under two types refers to two different labels.
    /// </summary>
    [Guid("B3DCA396-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotLabelServerClass : IRobotLabelServer, RobotLabelServer
    {
        /// <summary>
        /// Create returns the label as a COM interface. Store and StoreWithName take that interface
        /// back, so a label is usually created or fetched, changed, and then passed to one of them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020000)]
        public virtual extern IRobotLabel Create([In] IRobotLabelType lab_type, [In, MarshalAs(UnmanagedType.BStr)] string lab_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        public virtual extern void Store([In, MarshalAs(UnmanagedType.Interface)] IRobotLabel label);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern void Delete([In] IRobotLabelType lab_type, [In, MarshalAs(UnmanagedType.BStr)] string lab_name);
        /// <summary>
        /// Exist returns an int, while IsAvailable and IsUsed return bool marshalled from
        /// VARIANT_BOOL. Callers must not treat the int as a bool-typed result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern int Exist([In] IRobotLabelType lab_type, [In, MarshalAs(UnmanagedType.BStr)] string lab_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020004)]
        public virtual extern IRobotLabel Get([In] IRobotLabelType lab_type, [In, MarshalAs(UnmanagedType.BStr)] string lab_name);
        /// <summary>
        /// GetMany and GetAll return IRobotCollection. Items in such a collection come back through
        /// the collection's Get as IDispatch objects that need casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020005)]
        public virtual extern IRobotCollection GetMany([In] IRobotLabelType lab_type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020006)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection GetAll();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotLabel FindWithId([In] int unique_id);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020008)]
        public virtual extern void StoreWithName([In, MarshalAs(UnmanagedType.Interface)] IRobotLabel _label, [In, MarshalAs(UnmanagedType.BStr)] string _label_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNamesArray GetAvailableNames([In] IRobotLabelType _label_type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000a)]
        public virtual extern bool IsAvailable([In] IRobotLabelType _lab_type, [In, MarshalAs(UnmanagedType.BStr)] string _lab_name);
        /// <summary>
        /// All three arguments cross as COM values, with the two names as separate BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000b)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotLabel CreateLike([In] IRobotLabelType _lab_type, [In, MarshalAs(UnmanagedType.BStr)] string _lab_name, [In, MarshalAs(UnmanagedType.BStr)] string _like_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000c)]
        public virtual extern bool SetDefault([In] IRobotLabelType _lab_type, [In, MarshalAs(UnmanagedType.BStr)] string _lab_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDefault([In] IRobotLabelType _lab_type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000e)]
        public virtual extern bool IsUsed([In] IRobotLabelType _lab_type, [In, MarshalAs(UnmanagedType.BStr)] string _lab_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6002000f)]
        public virtual extern int GetUniqueId([In] IRobotLabelType _lab_type, [In, MarshalAs(UnmanagedType.BStr)] string _lab_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60020010)]
        public virtual extern string GetPredefinedName([In] IRobotPredefinedLabel _predef_label);
        /// <summary>
        /// The predefined label kind is returned through an out parameter alongside the bool, so C#
        /// requires the caller to supply a variable even when only the bool is needed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020011)]
        public virtual extern bool IsPredefinedName([In] IRobotLabelType _lab_type, [In, MarshalAs(UnmanagedType.BStr)] string _lab_name, out IRobotPredefinedLabel _ret_predef_lab);
    }

    [Guid("B3DCA397-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class RobotLabelCollectionClass : IRobotCollection, RobotLabelCollection
    {
        /// <summary>
        /// The label collection uses the same IDispatch-returning Get as the other collection
        /// classes, so each item must be cast to the label interface before use.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(2)]
        public virtual extern object Get([In] int idx);
    }

    /// <summary>
    /// FHidden marks the class as hidden in the type library, which keeps it out of object
    /// browsers. It can still be created by Guid from managed code.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("FBFE9E1E-5A3A-4822-8866-05A0C7A85ECC")]
    public class RobotLimitsClass : IRobotModalAnalysisLimits, RobotLimits
    {
        /// <summary>
        /// The limit kind and its value are passed together as one pair in a single call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern void DefineLimits([In] IRobotModalAnalysisLimitType _limit_type, [In] double _value);
    }
}

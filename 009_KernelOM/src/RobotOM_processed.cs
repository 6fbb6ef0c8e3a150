/*
 * Declares managed wrapper classes for COM objects so that .NET code can work with result queries
 * and rows, a view loaded from files, parameter lists, per-bar wind and snow settings, 3D
 * structure frames, screen captures, section databases and seismic site envelopes. No method has a
 * managed body. Each one is extern with MethodImplOptions.InternalCall, so the runtime forwards
 * the call to the COM object and converts the arguments as their attributes say. The main flow
 * across classes is result querying: a RobotResultQueryParams is filled through SetParam, then
 * passed with a RobotResultRowSet to RobotResultServer.Query, and the row set is then walked with
 * MoveFirst and MoveNext. The classes declare no fields, so all state lives in the COM objects
 * behind them.
 */
namespace KernelOM
{
    /// <summary>
    /// The Guid is the CLSID the runtime uses to activate the COM object behind this proxy, so it
    /// must match the registered class exactly. ClassInterfaceType.None means no class interface is
    /// generated, so callers reach these members only through the implemented interfaces.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("D82DF5EE-A8A4-49A4-ADE3-0D1D7931578A"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotResultQueryParamsClass : KernelOM.IRobotResultQueryParams, KernelOM.RobotResultQueryParams
    {
        /// <summary>
        /// Every DispId here must equal the one in the COM type library, because late-bound
        /// IDispatch callers find a member by that number and not by its name. This method takes
        /// and returns nothing, so the only sign of failure is the COMException the runtime raises
        /// from a failing HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern void Reset();
        /// <summary>
        /// The value is passed as a VARIANT (UnmanagedType.Struct), so the runtime converts a boxed
        /// int, double, bool or string, and a null becomes an empty VARIANT. A managed type with no
        /// VARIANT mapping fails during conversion, before the COM method runs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)]
        public virtual extern void SetParam([System.Runtime.InteropServices.In] KernelOM.IRobotResultParamType _param_id, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object _param_value);
        /// <summary>
        /// Takes the same IRobotResultParamType key as SetParam and GetParam, so a caller can test
        /// a key before reading it with GetParam.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743812)]
        public virtual extern bool IsParamSet([System.Runtime.InteropServices.In] KernelOM.IRobotResultParamType _param_id);
        /// <summary>
        /// The returned VARIANT is unpacked into object, so an empty VARIANT comes back as null.
        /// The caller must cast the result to the exact type that was stored: a value set as a
        /// boxed int has to be unboxed as int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743813)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetParam([System.Runtime.InteropServices.In] KernelOM.IRobotResultParamType _param_id);
    }

    /// <summary>
    /// TypeLibTypeFlags.FCanCreate records that the type library marks this class as creatable. Its
    /// members are keyed by an int result id, except GetParam, which uses the same
    /// IRobotResultParamType keys as the query parameters.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("C3D1C8B6-7EC6-4795-9AA3-7D9482D11F6E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class RobotResultRowClass : KernelOM.IRobotResultRow, KernelOM.RobotResultRow
    {
        /// <summary>
        /// Takes the same _result_id as GetValueType and GetValue, so a caller can test an id
        /// before reading a value from the row.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743808)]
        public virtual extern bool IsAvailable([System.Runtime.InteropServices.In] int _result_id);
        /// <summary>
        /// Returns an IRobotUniversalResultType for the id, which a caller can use to choose the
        /// cast for the object that GetValue returns for that same id.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)]
        public virtual extern KernelOM.IRobotUniversalResultType GetValueType([System.Runtime.InteropServices.In] int _result_id);
        /// <summary>
        /// The VARIANT result is unpacked into object. For example, a double result arrives as a
        /// boxed double and must be unboxed as double, because unboxing it as float or int throws
        /// InvalidCastException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetValue([System.Runtime.InteropServices.In] int _result_id);
        /// <summary>
        /// Reads a parameter from the row with the same key type as the query parameters, and
        /// returns it as a VARIANT converted to object, just as RobotResultQueryParams.GetParam
        /// does.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetParam([System.Runtime.InteropServices.In] KernelOM.IRobotResultParamType _result_param_id);
    }

    /// <summary>
    /// This row collection is what RobotResultServer.Query receives. Because it is marked
    /// FCanCreate, a caller can create an empty one to pass in. It also implements
    /// IRobotSerializable.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("4F11A01E-2692-4414-825D-FEBD007D1B5C"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class RobotResultRowSetClass : KernelOM.IRobotResultRowSet, KernelOM.RobotResultRowSet, KernelOM.IRobotSerializable
    {
        /// <summary>
        /// Both MoveFirst and MoveNext return a bool, which supports a walk of the form "if
        /// (MoveFirst()) do { ... } while (MoveNext());". The walk position is held in the COM
        /// object and not in managed code.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern bool MoveFirst();
        /// <summary>
        /// Moves the position held in the COM object, so a second walk over the same set must start
        /// again with MoveFirst.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)]
        public virtual extern bool MoveNext();
        /// <summary>
        /// Acts on the rows in the COM object that MoveFirst and MoveNext walk. Nothing is cached
        /// on the managed side, so the next walk sees whatever state the COM object has after this
        /// call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743812)]
        public virtual extern void Clear();
        /// <summary>
        /// This method and Read carry no DispId, unlike the other members of this class. The
        /// destination is passed as a plain IUnknown, so any COM object can be given, and the COM
        /// side decides which interface it asks that object for.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Write([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object _dest_stream);
        /// <summary>
        /// Mirrors Write: the source is also passed as a plain IUnknown pointer, and the bool
        /// result comes back from COM unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Read([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object _source_stream);
    }

    /// <summary>
    /// Unlike the row and row set classes, this query server proxy has no FCanCreate flag in its
    /// TypeLibType.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA3C3-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotResultServerClass : KernelOM.IRobotResultServer, KernelOM.RobotResultServer
    {
        /// <summary>
        /// Both arguments are passed as interface pointers. [In] applies to the pointer and not to
        /// the object it points to, so the server can fill the given RobotResultRowSet in place,
        /// while the return value is an IRobotResultQueryReturnType. Any parameters must be set on
        /// _params through SetParam before this call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743816)]
        public virtual extern KernelOM.IRobotResultQueryReturnType Query([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotResultQueryParams _params, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotResultRowSet _ret_results);
    }

    /// <summary>
    /// Proxy for a view whose file methods take their paths as BSTR strings and return int values
    /// that come straight from COM.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA388-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotRtfViewClass : KernelOM.IRobotRtfView, KernelOM.RobotRtfView
    {
        /// <summary>
        /// The path is sent as a BSTR. The int return is passed through from COM unchanged and its
        /// meaning is set there, while a failing HRESULT raises a COMException instead of
        /// returning.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)]
        public virtual extern int LoadFromFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string file_path);
        /// <summary>
        /// as_template is declared as int and not as bool, so a C# caller must pass a number, and
        /// that number goes to COM as it is.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern int SaveToFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string file_path, [System.Runtime.InteropServices.In] int as_template);
        /// <summary>
        /// Takes a path the same way as LoadFromFile and returns an int from COM in the same way.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)]
        public virtual extern int AppendFromFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string file_path);
        /// <summary>
        /// Takes no arguments and returns nothing, so it works only on the view's state inside the
        /// COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743812)]
        public virtual extern void Evaluate();
    }

    /// <summary>
    /// Parameter list that can be read by index through GetParameter or searched by name through
    /// FindParameter.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA392-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSTRParamsClass : KernelOM.IRobotSTRParams, KernelOM.RobotSTRParams
    {
        /// <summary>
        /// Returns an interface pointer wrapped as a RobotSTRParameter. The idx it takes is the
        /// kind of value that FindParameter returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotSTRParameter GetParameter([System.Runtime.InteropServices.In] int idx);
        /// <summary>
        /// Turns a name, sent as a BSTR, into an int index for GetParameter. The result for a name
        /// that is not found is decided by the COM object, so check it before passing it on.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern int FindParameter([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string param_name);
    }

    /// <summary>
    /// Holds per-bar wind and snow coefficients, each a double keyed by an int bar number. Each Get
    /// and Set pair uses the same bar number as its key.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("24AD4781-8029-4D5F-8E74-A62C7C32E206"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSWCodeECParamsClass : KernelOM.IRobotSWCodeECParams, KernelOM.RobotSWCodeECParams
    {
        /// <summary>
        /// Returns a plain double for _bar_num, so no VARIANT conversion takes place.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743898)]
        public virtual extern double WindBarCoeffGet([System.Runtime.InteropServices.In] int _bar_num);
        /// <summary>
        /// Pairs with WindBarCoeffGet on the same _bar_num. The coefficient goes to COM as a plain
        /// double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743899)]
        public virtual extern void WindBarCoeffSet([System.Runtime.InteropServices.In] int _bar_num, [System.Runtime.InteropServices.In] double _coeff);
        /// <summary>
        /// The snow counterpart of WindBarCoeffGet, keyed by the same kind of bar number.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743900)]
        public virtual extern double SnowBarCoeffGet([System.Runtime.InteropServices.In] int _bar_num);
        /// <summary>
        /// Pairs with SnowBarCoeffGet on the same _bar_num.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743901)]
        public virtual extern void SnowBarCoeffSet([System.Runtime.InteropServices.In] int _bar_num, [System.Runtime.InteropServices.In] double _coeff);
    }

    /// <summary>
    /// Has the same per-bar wind and snow pairs as RobotSWCodeECParamsClass, plus a per-bar
    /// location whose form is chosen by a bool _relative flag.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA35D-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSWCodeFRParamsClass : KernelOM.IRobotSWCodeFRParams, KernelOM.RobotSWCodeFRParams
    {
        /// <summary>
        /// Returns the wind coefficient for bar_num as a plain double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743909)]
        public virtual extern double WindBarCoeffGet([System.Runtime.InteropServices.In] int bar_num);
        /// <summary>
        /// Pairs with WindBarCoeffGet on the same bar_num.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743910)]
        public virtual extern void WindBarCoeffSet([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] double _coeff);
        /// <summary>
        /// Returns the snow coefficient for bar_num as a plain double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743911)]
        public virtual extern double SnowBarCoeffGet([System.Runtime.InteropServices.In] int bar_num);
        /// <summary>
        /// Pairs with SnowBarCoeffGet on the same bar_num.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743912)]
        public virtual extern void SnowBarCoeffSet([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] double _coeff);
        /// <summary>
        /// _relative is passed straight to COM and chooses the form of the double that comes back,
        /// so a caller must read the number in the same form it asked for.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743913)]
        public virtual extern double IsolatedRoofGetLocation([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] bool _relative);
        /// <summary>
        /// The argument order differs from the getter: the location comes before the _relative
        /// flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743914)]
        public virtual extern void IsolatedRoofSetLocation([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] double _location, [System.Runtime.InteropServices.In] bool _relative);
    }

    /// <summary>
    /// Has the same per-bar wind, snow and location members as RobotSWCodeFRParamsClass, under
    /// different DispIds and CLSID.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA35C-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSWCodePLParamsClass : KernelOM.IRobotSWCodePLParams, KernelOM.RobotSWCodePLParams
    {
        /// <summary>
        /// Returns the wind coefficient for bar_num as a plain double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743853)]
        public virtual extern double WindBarCoeffGet([System.Runtime.InteropServices.In] int bar_num);
        /// <summary>
        /// Pairs with WindBarCoeffGet on the same bar_num.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743854)]
        public virtual extern void WindBarCoeffSet([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] double bar_coeff);
        /// <summary>
        /// Returns the snow coefficient for bar_num as a plain double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743855)]
        public virtual extern double SnowBarCoeffGet([System.Runtime.InteropServices.In] int bar_num);
        /// <summary>
        /// Pairs with SnowBarCoeffGet on the same bar_num.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743856)]
        public virtual extern void SnowBarCoeffSet([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] double bar_coef);
        /// <summary>
        /// As in the FR class, the location comes before the _relative flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743857)]
        public virtual extern void IsolatedRoofSetLocation([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] double loc, [System.Runtime.InteropServices.In] bool _relative);
        /// <summary>
        /// The flag is passed straight to COM and chooses the form of the returned location, so
        /// read the result in that same form.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743858)]
        public virtual extern double IsolatedRoofGetLocation([System.Runtime.InteropServices.In] int bar_num, [System.Runtime.InteropServices.In] bool Relative);
    }

    /// <summary>
    /// A 3D structure whose frames are addressed by int index. It is marked FCanCreate in the type
    /// library.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("70F7C4CB-88DE-4D6E-B778-600201B01CD3"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class RobotSWStruct3DClass : KernelOM.IRobotSWStruct3D, KernelOM.RobotSWStruct3D
    {
        /// <summary>
        /// Returns the frame at _frame_idx wrapped as a RobotSWStruct3DFrame interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotSWStruct3DFrame GetFrame([System.Runtime.InteropServices.In] int _frame_idx);
        /// <summary>
        /// Pairs with GetFrame on the same _frame_idx. The frame is passed as an interface pointer,
        /// so the argument must be a COM-backed RobotSWStruct3DFrame, such as one that GetFrame
        /// returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743812)]
        public virtual extern void SetFrame([System.Runtime.InteropServices.In] int _frame_idx, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotSWStruct3DFrame _frame);
    }

    /// <summary>
    /// A frame holds its elements by int index in the same way that RobotSWStruct3D holds frames,
    /// which gives a structure to frame to element chain of get and set calls.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("5387939A-170C-4FAD-A079-DF714C2C846F"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSWStruct3DFrameClass : KernelOM.IRobotSWStruct3DFrame, KernelOM.RobotSWStruct3DFrame
    {
        /// <summary>
        /// Takes the element as an interface pointer, so it must be a COM-backed
        /// RobotSWStruct3DElement, and it pairs with GetElem on the same index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)]
        public virtual extern void SetElem([System.Runtime.InteropServices.In] int _elem_idx, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotSWStruct3DElement _elem);
        /// <summary>
        /// Returns the element at _elem_idx wrapped as a RobotSWStruct3DElement interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotSWStruct3DElement GetElem([System.Runtime.InteropServices.In] int _elem_idx);
    }

    /// <summary>
    /// Purlin generation settings, kept per bar number. It is marked FCanCreate in the type
    /// library.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("EE0AC56B-AE0F-4B97-BAC1-ADBA66AB5989"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class RobotSWStruct3DGenParamsClass : KernelOM.IRobotSWStruct3DGenParams, KernelOM.RobotSWStruct3DGenParams
    {
        /// <summary>
        /// Passes the purlin settings for _bar_num as an interface pointer, and pairs with
        /// GetPurlins on the same bar number.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743819)]
        public virtual extern void SetPurlins([System.Runtime.InteropServices.In] int _bar_num, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] KernelOM.RobotSWStruct3DPurlinGenParams _purlins_def);
        /// <summary>
        /// Returns the settings for _bar_num wrapped as RobotSWStruct3DPurlinGenParams.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743820)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotSWStruct3DPurlinGenParams GetPurlins([System.Runtime.InteropServices.In] int _bar_num);
    }

    /// <summary>
    /// Named entries handled both ways: Get turns an index into a BSTR name, Find turns a name into
    /// an index, and Remove takes a name.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA38C-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotScreenCaptureMngrClass : KernelOM.IRobotScreenCaptureMngr, KernelOM.RobotScreenCaptureMngr
    {
        /// <summary>
        /// The returned BSTR is converted to a managed string. The idx it takes is the kind of
        /// value that Find returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string Get([System.Runtime.InteropServices.In] int idx);
        /// <summary>
        /// Takes the name as a BSTR and not as an index, unlike Get.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern void Remove([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sc_name);
        /// <summary>
        /// Turns a name into the int index that Get accepts. The value for an unknown name is set
        /// by the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)]
        public virtual extern int Find([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sc_name);
    }

    /// <summary>
    /// A single section database that can list its names, load by name, or load from a file path.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA40C-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSectionDatabaseClass : KernelOM.IRobotSectionDatabase, KernelOM.RobotSectionDatabase
    {
        /// <summary>
        /// Returns the names wrapped as a RobotNamesArray interface and not as a managed array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotNamesArray GetAll();
        /// <summary>
        /// The name goes over as a BSTR, and the int result comes back from COM unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern int Load([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string db_name);
        /// <summary>
        /// Like Load, but takes a file path, and returns an int in the same way.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)]
        public virtual extern int LoadFromFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string file_path);
    }

    /// <summary>
    /// An index-ordered list of database names, with members to add, move, find and remove entries
    /// and to open a RobotSectionDatabase by position.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("B3DCA40E-DBD7-11D4-B89F-0050DA76755E"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSectionDatabaseListClass : KernelOM.IRobotSectionDatabaseList, KernelOM.RobotSectionDatabaseList
    {
        /// <summary>
        /// Returns the name at idx as a managed string converted from a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string Get([System.Runtime.InteropServices.In] int idx);
        /// <summary>
        /// Turns a name into an int index that Get, ChangeIndex, Remove and GetDatabase can take.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743810)]
        public virtual extern int Find([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string db_name);
        /// <summary>
        /// Moves an entry between positions. After this call, indexes cached from Find or Add may
        /// no longer point to the same entry, so look them up again.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743811)]
        public virtual extern void ChangeIndex([System.Runtime.InteropServices.In] int cur_idx, [System.Runtime.InteropServices.In] int new_idx);
        /// <summary>
        /// Adds by name and returns an int from COM, which can be checked before it is used as an
        /// index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743812)]
        public virtual extern int Add([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string db_name);
        /// <summary>
        /// Adds from a file path instead of by name, and returns an int in the same way.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743813)]
        public virtual extern int AddFromFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string file_path);
        /// <summary>
        /// Removes by position. After this call, indexes obtained earlier may no longer point to
        /// the same entry.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743814)]
        public virtual extern void Remove([System.Runtime.InteropServices.In] int idx);
        /// <summary>
        /// Returns the database at idx wrapped as a RobotSectionDatabase interface, whose Load and
        /// GetAll members can then be used.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743815)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KernelOM.RobotSectionDatabase GetDatabase([System.Runtime.InteropServices.In] int idx);
    }

    /// <summary>
    /// Per-site active flags for the 2008 envelope, keyed by
    /// IRobotSeismicAnalysis_PS_92_2008_SiteType.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("ED626431-0925-4F8C-9A86-2A2A239AD614"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSeismicAnalysis_PS_92_2008_SiteEnvelopeClass : KernelOM.IRobotSeismicAnalysis_PS_92_2008_SiteEnvelope, KernelOM.RobotSeismicAnalysis_PS_92_2008_SiteEnvelope
    {
        /// <summary>
        /// _is_active is marked Optional with DefaultParameterValue(true), so SetActive(site) sends
        /// true, and turning a site off needs an explicit SetActive(site, false).
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743808)]
        public virtual extern void SetActive([System.Runtime.InteropServices.In] KernelOM.IRobotSeismicAnalysis_PS_92_2008_SiteType _site, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(true)] bool _is_active);
        /// <summary>
        /// Reads the flag for _site as a managed bool converted from the COM return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)]
        public virtual extern bool IsActive([System.Runtime.InteropServices.In] KernelOM.IRobotSeismicAnalysis_PS_92_2008_SiteType _site);
    }

    /// <summary>
    /// Matches the 2008 class but takes IRobotSeismicAnalysis_PS_92_SiteType. Because the two
    /// classes use different site types, a site value from one cannot be passed to the other
    /// without a conversion.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("60BD561B-65CC-415E-AACD-0F8340C90A95"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class RobotSeismicAnalysis_PS_92_SiteEnvelopeClass : KernelOM.IRobotSeismicAnalysis_PS_92_SiteEnvelope, KernelOM.RobotSeismicAnalysis_PS_92_SiteEnvelope
    {
        /// <summary>
        /// As in the 2008 class, omitting _is_active sends true to COM.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743808)]
        public virtual extern void SetActive([System.Runtime.InteropServices.In] KernelOM.IRobotSeismicAnalysis_PS_92_SiteType _site, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(true)] bool _is_active);
        /// <summary>
        /// Reads the flag for _site, and pairs with SetActive on the same site value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610743809)]
        public virtual extern bool IsActive([System.Runtime.InteropServices.In] KernelOM.IRobotSeismicAnalysis_PS_92_SiteType _site);
    }
}

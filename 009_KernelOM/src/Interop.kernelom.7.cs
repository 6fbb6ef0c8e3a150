/*
 * Declares managed wrappers for COM classes that cover background files and their layers, bar
 * buckling, deflection and displacement results, bar geometry and labels, elastic ground settings,
 * bar finite elements and bar ends. Each class carries ComImport and a Guid, so constructing one
 * with new makes the runtime ask COM to create an object of that class id. Every method is an
 * extern InternalCall that the runtime forwards to the COM object, marshaling strings as BSTRs and
 * object results as interface pointers. No data is kept on the managed side. Some calls return
 * results by filling an object the caller passes in, as RobotBar.GetElemsData does with a
 * RobotBarElementDataSet.
 */
namespace KernelOM
{
    /// <summary>
    /// Wraps a COM object whose members address background layers by an int index. Get returns a
    /// layer's name and imported flag together, IsImported and SetImported work on the flag alone,
    /// and FindName goes the other way, from a name string to an int.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("67B63BA4-CA2E-44B3-8E72-16EB3AEEF67F")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBackgroundLayersClass : global::KernelOM.IRobotBackgroundLayers, global::KernelOM.RobotBackgroundLayers
    {
        /// <summary>
        /// Both results come back only through out parameters, so the caller must supply a string
        /// and a bool variable. The name arrives as a BSTR and the marshaler turns it into a
        /// managed string.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Get([global::System.Runtime.InteropServices.In] int _layer_idx, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] out string _layer_name, out bool _is_imported);

        /// <summary>
        /// Reads only the imported flag for the index, for callers that do not need the name that
        /// Get also returns.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsImported([global::System.Runtime.InteropServices.In] int _layer_idx);

        /// <summary>
        /// Both arguments are passed in only and nothing is returned. Any failure reported by the
        /// COM object reaches the caller as an exception from the runtime, not as a return value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetImported([global::System.Runtime.InteropServices.In] int _layer_idx, [global::System.Runtime.InteropServices.In] bool _is_imported);

        /// <summary>
        /// The name goes to the COM object as a BSTR, and the answer is a plain int with no out
        /// parameters.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int FindName([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr), global::System.Runtime.InteropServices.In] string _layer_name);
    }
    /// <summary>
    /// Wraps a COM object that manages backgrounds identified by int numbers. Create builds one
    /// from a file path, Get fetches one by number, GetAllNumbers lists the numbers, and Remove and
    /// RemoveAll delete them.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("41647A93-3033-4A32-907F-EB07B473FE79")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBackgroundServerClass : global::KernelOM.IRobotBackgroundServer, global::KernelOM.RobotBackgroundServer
    {
        /// <summary>
        /// The file path is marshaled as a BSTR and _as_link as a bool. The result is an interface
        /// pointer, which the runtime wraps so it can be used as RobotBackground.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743808)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBackground Create([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr), global::System.Runtime.InteropServices.In] string _file_path, [global::System.Runtime.InteropServices.In] bool _as_link);

        /// <summary>
        /// Takes the same kind of int number that Get accepts and that GetAllNumbers returns. It
        /// has no return value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Remove([global::System.Runtime.InteropServices.In] int _number);

        /// <summary>
        /// Takes no arguments and has no return value, so the call gives no count of what it
        /// removed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveAll();

        /// <summary>
        /// Returns the background for one number as an interface wrapped by the runtime. To visit
        /// every background, pass each entry of GetAllNumbers here.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBackground Get([global::System.Runtime.InteropServices.In] int _number);

        /// <summary>
        /// The int[] return has no MarshalAs, so it uses the COM default for arrays, a SAFEARRAY,
        /// which the runtime turns into a managed int array.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int[] GetAllNumbers();
    }

    /// <summary>
    /// Wraps a COM object that serves bar buckling results. CriticalCoef is keyed by load case and
    /// mode only. EigenValue adds a bar number and returns a data object rather than a single
    /// double.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3D1-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarBucklingServerClass : global::KernelOM.IRobotBarBucklingServer, global::KernelOM.RobotBarBucklingServer
    {
        /// <summary>
        /// Takes no bar number, unlike EigenValue, so its double is looked up per case and mode
        /// alone. Keep the argument order case_num then mode_num, because both are ints and
        /// swapping them still compiles.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743808)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double CriticalCoef([global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] int mode_num);

        /// <summary>
        /// The three int keys are in the order bar, case, mode. The result is an interface wrapped
        /// as RobotBarBucklingData, so its values are read through that object's members.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarBucklingData EigenValue([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] int mode_num);
    }
    /// <summary>
    /// Wraps a COM bar object. It offers label management keyed by IRobotLabelType, section and
    /// offset assignment by name with a reverse flag, orientation control, the local axis matrix, a
    /// gamma angle computed from a vector, and element data returned into a caller-supplied set.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3B1-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarClass : global::KernelOM.IRobotBar, global::KernelOM.RobotBar
    {
        /// <summary>
        /// The label is chosen by its type enum and a name string sent as a BSTR. Each of the label
        /// methods below takes the same lab_type key.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr), global::System.Runtime.InteropServices.In] string lab_name);

        /// <summary>
        /// Returns an int, not a bool, so compare the value numerically instead of treating it as a
        /// bool.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int HasLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Takes only the label type, so no name is needed to remove a label.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Returns only the label's name as a string marshaled from a BSTR. Use GetLabel when the
        /// label object itself is needed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern string GetLabelName([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Returns the label as an IRobotLabel interface wrapped by the runtime.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743813)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotLabel GetLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Returns all labels as an IRobotCollection. Its items come back as plain objects and must
        /// be cast to the interface wanted.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743814)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotCollection GetLabels();

        /// <summary>
        /// The section is given by name as a BSTR, and _reverse is a separate bool passed in with
        /// it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809360)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetSection([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr), global::System.Runtime.InteropServices.In] string _section_name, [global::System.Runtime.InteropServices.In] bool _reverse);

        /// <summary>
        /// Takes no arguments and returns a RobotSelection interface wrapped by the runtime.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809367)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.RobotSelection GetSimpleBars();

        /// <summary>
        /// Has the same shape as SetSection, a BSTR name plus a _reverse bool, but names an offset.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809370)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetOffset([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr), global::System.Runtime.InteropServices.In] string _offset_name, [global::System.Runtime.InteropServices.In] bool _reverse);

        /// <summary>
        /// Takes no arguments and returns nothing. SetOrientation is the variant that takes an
        /// explicit axis sense.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809371)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ChangeOrientation();

        /// <summary>
        /// The direction is given as an IRobotGeoCoordinateAxisSense enum value passed in only.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809372)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetOrientation([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotGeoCoordinateAxisSense _dir);

        /// <summary>
        /// Returns a 3x3 matrix as nine separate out doubles. Each name carries its row and column
        /// digits, so _m12 is row 1, column 2. The caller must supply all nine variables.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809375)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void GetLocalMtx(out double _m00, out double _m01, out double _m02, out double _m10, out double _m11, out double _m12, out double _m20, out double _m21, out double _m22);

        /// <summary>
        /// Takes three components of a vector, named as the local Z axis, passed as separate
        /// doubles, and returns one double.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809376)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double CalcGamma([global::System.Runtime.InteropServices.In] double _local_Z_x, [global::System.Runtime.InteropServices.In] double _local_Z_y, [global::System.Runtime.InteropServices.In] double _local_Z_z);

        /// <summary>
        /// Returns nothing itself. The data can come back only by the COM object filling the
        /// RobotBarElementDataSet passed in, so the caller must create that set before the call and
        /// read it afterwards through GetBarNumber, GetElemCountForBar and GetElemForBar.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809380)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void GetElemsData([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface), global::System.Runtime.InteropServices.In] global::KernelOM.RobotBarElementDataSet _ret_data);
    }
    /// <summary>
    /// Wraps a COM bar collection. Only Get is declared here, and it hands items back as plain
    /// objects.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3B2-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarCollectionClass : global::KernelOM.IRobotCollection, global::KernelOM.RobotBarCollection
    {
        /// <summary>
        /// The item comes back as an IDispatch pointer typed as object. Casting it to a COM
        /// interface makes the runtime query the object for it, and a failed cast throws
        /// InvalidCastException.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(2)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern object Get([global::System.Runtime.InteropServices.In] int idx);
    }
    /// <summary>
    /// Wraps a COM object that serves bar deflection results. Value and MaxValue take a bar and
    /// case, Dyn methods add a mode number, DynComb methods add a mode combination type, and Ex
    /// methods add a case component. Every method returns a RobotBarDeflectionData interface.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3CF-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarDeflectionServerClass : global::KernelOM.IRobotBarDeflectionServer, global::KernelOM.RobotBarDeflectionServer
    {
        /// <summary>
        /// pos is the only double argument and follows the two int keys bar_num and case_num.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743808)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData Value([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] double pos);

        /// <summary>
        /// Drops pos from Value's arguments, so the result is not tied to a position given by the
        /// caller.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData MaxValue([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num);

        /// <summary>
        /// mode_num comes before pos here. Because bar_num, case_num and mode_num are all ints, a
        /// swapped argument still compiles.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData DynValue([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] int mode_num, [global::System.Runtime.InteropServices.In] double pos);

        /// <summary>
        /// Unlike DynValue, pos comes before the combination enum cmb, and there is no mode number.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData DynCombValue([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] double pos, [global::System.Runtime.InteropServices.In] global::KernelOM.IRobotModeCombinationType cmb);

        /// <summary>
        /// Takes the same three int keys as DynValue, in the same order, without pos.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData DynMaxValue([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] int mode_num);

        /// <summary>
        /// Has DynCombValue's arguments without pos, so cmb directly follows case_num.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743813)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData DynCombMaxValue([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] global::KernelOM.IRobotModeCombinationType cmb);

        /// <summary>
        /// case_cmpnt sits between case_num and pos, so all three leading arguments are ints and
        /// easy to misorder.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743814)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData ValueEx([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] int case_cmpnt, [global::System.Runtime.InteropServices.In] double pos);

        /// <summary>
        /// Is ValueEx without pos, with the three int keys in the same order.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743815)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern RobotBarDeflectionData MaxValueEx([global::System.Runtime.InteropServices.In] int bar_num, [global::System.Runtime.InteropServices.In] int case_num, [global::System.Runtime.InteropServices.In] int case_cmpnt);
    }
    /// <summary>
    /// Wraps a COM object that serves bar displacement results as IRobotDisplacementData. Its
    /// argument order differs from the deflection server: _pos comes second, right after the bar
    /// number and before the case number.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA403-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarDisplacementServerClass : global::KernelOM.IRobotBarDisplacementServer, global::KernelOM.RobotBarDisplacementServer
    {
        /// <summary>
        /// _case_cmpnt is optional, with a default of 1. C# writes that 1 into each call site that
        /// omits the argument, so changing the default here does not affect callers that were
        /// already compiled.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743808)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotDisplacementData Value([global::System.Runtime.InteropServices.In] int _bar_num, [global::System.Runtime.InteropServices.In] double _pos, [global::System.Runtime.InteropServices.In] int _case_num, [global::System.Runtime.InteropServices.In] int _case_cmpnt = 1);

        /// <summary>
        /// The mode argument _mode has no default, so all four arguments must be given. The order
        /// is bar, pos, case, mode.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotDisplacementData DynValue([global::System.Runtime.InteropServices.In] int _bar_num, [global::System.Runtime.InteropServices.In] double _pos, [global::System.Runtime.InteropServices.In] int _case_num, [global::System.Runtime.InteropServices.In] int _mode);

        /// <summary>
        /// The last argument is a mode combination enum instead of a mode number. The other
        /// arguments are in the same order as DynValue.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotDisplacementData DynCombValue([global::System.Runtime.InteropServices.In] int _bar_num, [global::System.Runtime.InteropServices.In] double _pos, [global::System.Runtime.InteropServices.In] int _case_num, [global::System.Runtime.InteropServices.In] global::KernelOM.IRobotModeCombinationType _mode_cmb);
    }
    /// <summary>
    /// Wraps COM elastic ground data, accessed one uplift direction at a time through SetOneDir and
    /// GetOneDir.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3EE-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarElasticGroundDataClass : global::KernelOM.IRobotBarElasticGroundData, global::KernelOM.RobotBarElasticGroundData
    {
        /// <summary>
        /// Assigns an IRobotUpliftSense value for one IRobotUpliftDirection key. Both arguments are
        /// passed in only.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743814)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetOneDir([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotUpliftDirection _uplift_dir, [global::System.Runtime.InteropServices.In] global::KernelOM.IRobotUpliftSense _uplift_type);

        /// <summary>
        /// Takes the same direction enum as SetOneDir and returns a value of the sense type that
        /// SetOneDir accepts.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743815)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotUpliftSense GetOneDir([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotUpliftDirection _uplift_dir);
    }
    /// <summary>
    /// Wraps a COM bar element collection. Like RobotBarCollectionClass, its Get returns items as
    /// IDispatch objects that callers cast to the interface they need.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("59B6254F-9A48-4E1E-A35F-15EF4F90674D")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarElementCollectionClass : global::KernelOM.IRobotCollection, global::KernelOM.RobotBarElementCollection
    {
        /// <summary>
        /// idx is passed in only. The object returned is an IDispatch pointer wrapped by the
        /// runtime.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(2)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern object Get([global::System.Runtime.InteropServices.In] int idx);
    }
    /// <summary>
    /// Wraps a single COM bar element. It also implements IRobotSerializable, so besides reading
    /// node coordinates it can be written to and read from a stream. Instances serve as the output
    /// object that RobotBarElementDataSet's GetElem and GetElemForBar fill.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibType(2)]
    [global::System.Runtime.InteropServices.Guid("1E1FB636-77F9-4FEC-B34C-D117C03FC349")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarElementDataClass : global::KernelOM.IRobotBarElementData, global::KernelOM.RobotBarElementData, global::KernelOM.IRobotSerializable
    {
        /// <summary>
        /// Gives the start node's coordinates through three out doubles and also returns an int, so
        /// the caller receives four values from one call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetStartNode(out double _x, out double _y, out double _z);

        /// <summary>
        /// Mirrors GetStartNode for the end node, with the same out parameters and int return.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetEndNode(out double _x, out double _y, out double _z);

        /// <summary>
        /// Comes from IRobotSerializable and carries no DispId here. The stream is passed as an
        /// IUnknown object, and the bool result is whatever the COM object reports.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Write([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown), global::System.Runtime.InteropServices.In] object _dest_stream);

        /// <summary>
        /// Takes a source stream, also marshaled as IUnknown, and returns a bool from the COM
        /// object.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Read([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown), global::System.Runtime.InteropServices.In] object _source_stream);
    }
    /// <summary>
    /// Wraps a COM set of bar elements, as filled by RobotBar.GetElemsData. Elements can be read by
    /// flat index or by bar index plus element index, each copied into a caller-supplied
    /// RobotBarElementData. Like the element class, it can be written to and read from a stream.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibType(2)]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.Guid("1BD29CBC-520D-48EB-8B0E-6340A6039192")]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarElementDataSetClass : global::KernelOM.IRobotBarElementDataSet, global::KernelOM.RobotBarElementDataSet, global::KernelOM.IRobotSerializable
    {
        /// <summary>
        /// The element's data comes back by filling _ret_data, which must already exist, for
        /// example a new RobotBarElementDataClass. The int returned is separate from that data.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743809)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetElem([global::System.Runtime.InteropServices.In] int _elem_idx, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::KernelOM.RobotBarElementData _ret_data);

        /// <summary>
        /// Maps a bar index within the set to an int bar number. The index and the number are
        /// different values.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetBarNumber([global::System.Runtime.InteropServices.In] int _bar_idx);

        /// <summary>
        /// Gives the element count for one bar index. Use it to bound the loop over _elem_idx
        /// passed to GetElemForBar with the same _bar_idx.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetElemCountForBar([global::System.Runtime.InteropServices.In] int _bar_idx);

        /// <summary>
        /// Takes both indexes, then fills the caller's _ret_data as GetElem does. A typical read
        /// loops over bar indexes, gets each count from GetElemCountForBar, and calls this once per
        /// element.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743813)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetElemForBar([global::System.Runtime.InteropServices.In] int _bar_idx, [global::System.Runtime.InteropServices.In] int _elem_idx, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::KernelOM.RobotBarElementData _ret_data);

        /// <summary>
        /// Comes from IRobotSerializable and has no DispId. It takes the destination stream as an
        /// IUnknown object and returns a bool.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Write([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown), global::System.Runtime.InteropServices.In] object _dest_stream);

        /// <summary>
        /// Reads the set back from a source stream passed as IUnknown and returns a bool.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool Read([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown), global::System.Runtime.InteropServices.In] object _source_stream);
    }
    /// <summary>
    /// Wraps COM bar end bracket data, where each value is chosen by an
    /// IRobotBarEndBracketDataValue key and carries a separate relative flag.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3BC-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarEndBracketDataClass : global::KernelOM.IRobotBarEndBracketData, global::KernelOM.RobotBarEndBracketData
    {
        /// <summary>
        /// Relative is an int, not a bool, so it is passed as a number along with the key and the
        /// double value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetValue([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotBarEndBracketDataValue _param, [global::System.Runtime.InteropServices.In] double _value, [global::System.Runtime.InteropServices.In] int Relative);

        /// <summary>
        /// Returns only the double for the key. Whether it is relative must be asked separately
        /// with IsValueRelative.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double GetValue([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotBarEndBracketDataValue _param);

        /// <summary>
        /// Returns an int for the same key, matching the int form of SetValue's Relative argument.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int IsValueRelative([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotBarEndBracketDataValue _param);
    }
    /// <summary>
    /// Wraps a COM bar end object. It has the same label members as RobotBarClass, all keyed by
    /// IRobotLabelType, plus GetOffsetValue to read offset data.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("B3DCA3B0-DBD7-11D4-B89F-0050DA76755E")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport]
    public class RobotBarEndClass : global::KernelOM.IRobotBarEnd, global::KernelOM.RobotBarEnd
    {
        /// <summary>
        /// Sets a label by type and name, the name marshaled as a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743810)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr), global::System.Runtime.InteropServices.In] string lab_name);

        /// <summary>
        /// Returns an int rather than a bool, like RobotBar.HasLabel.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743811)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int HasLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Returns the label as an IRobotLabel interface wrapped by the runtime.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743812)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotLabel GetLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Removes by label type only, and no name is passed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743813)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveLabel([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Returns just the label name as a managed string marshaled from a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743814)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern string GetLabelName([global::System.Runtime.InteropServices.In] global::KernelOM.IRobotLabelType lab_type);

        /// <summary>
        /// Returns an IRobotCollection whose items are plain objects that callers cast to the
        /// interface they need.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743815)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.IRobotCollection GetLabels();

        /// <summary>
        /// Takes no arguments and returns the end's offset data as a RobotBarEndOffsetData
        /// interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610743816)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::KernelOM.RobotBarEndOffsetData GetOffsetValue();
    }
}

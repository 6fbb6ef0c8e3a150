/*
 * Declares managed wrappers for COM classes of the KernelOM library. They cover table
 * configuration and frames, thickness data, time-history parameters, functions and point
 * collections, unit editing and management, universal result access and value arrays. Each class
 * is marked ComImport with a Guid, so constructing one with new asks COM to create the object with
 * that class identifier. Every extern InternalCall method has no managed body: the runtime
 * forwards the call to the matching member of an interface the class lists, and a failing HRESULT
 * surfaces as a managed exception. All state lives in the COM objects, and wrappers pass each
 * other around through interface-typed parameters and returns.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace KernelOM
{
    /// <summary>
    /// ClassInterfaceType.None stops the runtime from generating a class interface, so these
    /// wrappers expose only the interfaces they list. Calls reach the COM object through those
    /// interfaces, not through the class itself.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("B3DCA360-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotTableConfigClass : IRobotTableConfig, RobotTableConfig
    {
        /// <summary>
        /// _set is an int rather than a bool, so a numeric value crosses to the native side as-is.
        /// The _flag argument selects which setting changes.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetFlag([In] IRobotTableConfigFlag _flag, [In] int _set);
        /// <summary>
        /// The value to change is chosen by value_id, and val is passed as a double with no
        /// conversion on the managed side.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetValue([In] IRobotTableConfigValue value_id, [In] double val);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("98044A7A-B7BF-4459-9CED-4FA9CCD39463")]
    public class RobotTableFrameClass : IRobotTableFrame, RobotTableFrame
    {
        /// <summary>
        /// The result is marshaled as a COM interface pointer and wrapped in a runtime-callable
        /// wrapper. The object it refers to stays owned by the COM side.
        /// </summary>
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotTable Get([In] int _idx);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In] int _table_idx);

        /// <summary>
        /// _name is converted to a BSTR for the call. The table is addressed by the same int index
        /// that GetName takes.
        /// </summary>
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetName([In] int _table_idx, [In][MarshalAs(UnmanagedType.BStr)] string _name);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("B3DCA3C0-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotThicknessHomoDataClass : IRobotThicknessHomoData, RobotThicknessHomoData
    {
        /// <summary>
        /// Each of the three points is written as three separate doubles. The matching Get method
        /// returns them through out parameters instead of an array, so no managed allocation is
        /// needed.
        /// </summary>
        [DispId(1610743818)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetP1([In] double _x, [In] double _y, [In] double _z);

        [DispId(1610743819)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetP1([Out] out double _x, [Out] out double _y, [Out] out double _z);

        [DispId(1610743820)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetP2([In] double _x, [In] double _y, [In] double _z);

        [DispId(1610743821)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetP2([Out] out double _x, [Out] out double _y, [Out] out double _z);

        [DispId(1610743822)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetP3([In] double _x, [In] double _y, [In] double _z);

        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetP3([Out] out double _x, [Out] out double _y, [Out] out double _z);

        /// <summary>
        /// Takes a switch and a coefficient in a single call, so both change together.
        /// </summary>
        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetReduction([In] bool _set, [In] double _Ig_cf);

        /// <summary>
        /// Has the same shape as SetReduction, read in reverse: the switch comes back as the return
        /// value and the coefficient through the out parameter.
        /// </summary>
        [DispId(1610743825)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetReduction([Out] out double _Ig_cf);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("B3DCA3C1-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotThicknessMatrixClass : IRobotThicknessMatrix, RobotThicknessMatrix
    {
        /// <summary>
        /// The entry to read is chosen by val_id. SetValue below uses the same selector, so one
        /// value id addresses the same entry in both directions.
        /// </summary>
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetValue([In] IRobotThicknessMatrixValue val_id);

        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetValue([In] IRobotThicknessMatrixValue val_id, [In] double val);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("B3DCA3C2-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotThicknessOrthoDataClass : IRobotThicknessOrthoData, RobotThicknessOrthoData
    {
        /// <summary>
        /// The vector is passed and returned as three doubles, one call each way, matching the
        /// point methods of the homogeneous thickness class.
        /// </summary>
        [DispId(1610743843)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetVector([In] double _x, [In] double _y, [In] double _z);

        [DispId(1610743844)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetVector([Out] out double _x, [Out] out double _y, [Out] out double _z);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("244A5A7E-A35D-4B53-B67C-6E0301141AAF")]
    public class RobotThicknessQuantitySurveyClass : IRobotThicknessQuantitySurvey, RobotThicknessQuantitySurvey
    {
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In] int _idx);

        /// <summary>
        /// UnmanagedType.Struct marshals the object argument as a VARIANT, so one parameter can
        /// carry values of different types, such as an int or a string. The four getters below all
        /// take their argument this way.
        /// </summary>
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetUnitWeight([In][MarshalAs(UnmanagedType.Struct)] object _idx_or_name);

        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetWeight([In][MarshalAs(UnmanagedType.Struct)] object _idx_or_name);

        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetVolume([In][MarshalAs(UnmanagedType.Struct)] object _idx_or_name);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetArea([In][MarshalAs(UnmanagedType.Struct)] object _idx_or_name);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("7A60FF7F-EA85-4B6B-8B1F-324E38187CD8")]
    public class RobotTimeHistoryAnalysisParamsClass : IRobotTimeHistoryAnalysisParams, RobotTimeHistoryAnalysisParams
    {
        /// <summary>
        /// Stores a time function name as a BSTR together with a coefficient and a shift, keyed by
        /// case number. Find turns a case number into the int index that Delete and Get take.
        /// </summary>
        [DispId(1610743818)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Set([In] int _case_num, [In][MarshalAs(UnmanagedType.BStr)] string _time_fun, [In] double _coeff, [In] double _shift);

        [DispId(1610743819)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Find([In] int _case_num);

        [DispId(1610743820)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete([In] int _idx);

        /// <summary>
        /// Returns all four stored fields through out parameters. The string comes back as a BSTR
        /// that the marshaler converts into a managed string.
        /// </summary>
        [DispId(1610743821)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Get([In] int _idx, [Out] out int _case_num, [Out][MarshalAs(UnmanagedType.BStr)] out string _time_fun, [Out] out double _coeff, [Out] out double _shift);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("73E66876-1C5E-4847-9013-2BF5AB40128B")]
    public class RobotTimeHistoryFunctionListClass : IRobotTimeHistoryFunctionList, RobotTimeHistoryFunctionList
    {
        /// <summary>
        /// Looks up a stored function by index and returns its points as an interface-wrapped
        /// collection.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotTimeHistoryPointsCollection Get([In] int _idx);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete([In] int _idx);

        /// <summary>
        /// Returns a new points collection. It can be filled through its Add method and then passed
        /// to Store with a name.
        /// </summary>
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotTimeHistoryPointsCollection Create();

        /// <summary>
        /// Takes the function name and a points collection interface and returns an int. Find also
        /// returns an int for a name, and GetName goes from an index back to a name.
        /// </summary>
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Store([In][MarshalAs(UnmanagedType.BStr)] string _function_name, [In][MarshalAs(UnmanagedType.Interface)] RobotTimeHistoryPointsCollection _points);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Find([In][MarshalAs(UnmanagedType.BStr)] string _function_name);

        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In] int _idx);

        /// <summary>
        /// Combines two stored functions, each chosen by index and scaled by its own coefficient,
        /// into a new points collection.
        /// </summary>
        [DispId(1610743815)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotTimeHistoryPointsCollection CreateSum([In] int _fun1_idx, [In] double _fun1_coeff, [In] int _fun2_idx, [In] double _fun2_coeff);

        /// <summary>
        /// The path is passed as a BSTR and the file is read by the COM object, not by managed
        /// code. Failures come back as exceptions from the failed HRESULT.
        /// </summary>
        [DispId(1610743816)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddFromFile([In][MarshalAs(UnmanagedType.BStr)] string _file_path);

        [DispId(1610743817)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveToFile([In][MarshalAs(UnmanagedType.BStr)] string _file_path);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("125502B7-FF87-43D2-AD62-50137C689194")]
    public class RobotTimeHistoryModalDecompositionParamsClass : IRobotTimeHistoryModalDecompositionParams, RobotTimeHistoryModalDecompositionParams
    {
        /// <summary>
        /// Get and Delete address entries by list index, while SetDamping, GetDamping, IsDefined
        /// and DeleteMode address them by mode number. A mode number passed where an index is
        /// expected addresses a different entry.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Get([In] int _idx, [Out] out int _mode, [Out] out double _damp);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete([In] int _idx);

        /// <summary>
        /// The damping value is keyed by mode number. IsDefined can test a mode number before
        /// calling GetDamping on it.
        /// </summary>
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetDamping([In] int _mode, [In] double _damp);

        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetDamping([In] int _mode);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsDefined([In] int _mode);

        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DeleteMode([In] int _mode);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("1E662AAB-2743-479F-90F6-E4F9ADE029C1")]
    public class RobotTimeHistoryPointsCollectionClass : IRobotTimeHistoryPointsCollection, RobotTimeHistoryPointsCollection
    {
        /// <summary>
        /// Each point is an x,y pair of doubles. Find takes an x value and returns an int, which is
        /// the index that Get and Delete use.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Add([In] double _x, [In] double _y);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();

        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Find([In] double _x);

        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Get([In] int _idx, [Out] out double _x, [Out] out double _y);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete([In] int _idx);

        /// <summary>
        /// Both file methods take the path as a BSTR, and the COM object performs the file access.
        /// </summary>
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadFromFile([In][MarshalAs(UnmanagedType.BStr)] string _file_path);

        [DispId(1610743815)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveToFile([In][MarshalAs(UnmanagedType.BStr)] string _file_path);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("F37DACFC-54D1-408F-B995-E9A36E07DB6A")]
    public class RobotTimeHistoryResultServerClass : IRobotTimeHistoryResultServer, RobotTimeHistoryResultServer
    {
        /// <summary>
        /// A result is selected by three ints (node, case and step) and returned as a
        /// RobotTimeHistoryResults interface wrapper.
        /// </summary>
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotTimeHistoryResults Value([In] int _node, [In] int _case, [In] int _step);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("15217768-858A-4E0E-8724-44BC6D4EED2B")]
    public class RobotUnitEditionServerClass : IRobotUnitEditionServer, RobotUnitEditionServer
    {
        /// <summary>
        /// Every member except Set takes an IRobotUnitEditionType first, so each edition type keeps
        /// its own list, with its own indices and Count.
        /// </summary>
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotUnitEditionData Get([In] IRobotUnitEditionType _type, [In] int _idx);

        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Set([In][MarshalAs(UnmanagedType.Interface)] RobotUnitEditionData _data);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Find([In] IRobotUnitEditionType _type, [In][MarshalAs(UnmanagedType.BStr)] string _name);

        /// <summary>
        /// Adds a unit name with a coefficient under the given type and returns an int. The int
        /// index form is what Get and Delete take.
        /// </summary>
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int New([In] IRobotUnitEditionType _type, [In][MarshalAs(UnmanagedType.BStr)] string _unit, [In] double _coeff);

        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete([In] IRobotUnitEditionType _type, [In] int _idx);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Count([In] IRobotUnitEditionType _type);
    }

    /// <summary>
    /// ComSourceInterfaces names _IRobotUnitMngrEvents as the event source. The string is a
    /// null-separated list closed by a double null. Implementing _IRobotUnitMngrEvents_Event lets
    /// managed code subscribe to these COM events through connection points.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("29CFD3D8-0422-49F3-AC61-F74FA810459E")]
    [ComSourceInterfaces("KernelOM._IRobotUnitMngrEvents\0\0")]
    public class RobotUnitMngrClass : IRobotUnitMngr, RobotUnitMngr, _IRobotUnitMngrEvents_Event
    {
        /// <summary>
        /// Count, Set, Get, GetName and GetCoeff all take an IRobotUnitType first. GetName also
        /// takes an index, and GetCoeff returns a double for the type.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Count([In] IRobotUnitType _type);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Set([In] IRobotUnitType _type, [In][MarshalAs(UnmanagedType.Interface)] RobotUnitData _data);

        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotUnitData Get([In] IRobotUnitType _type);

        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In] IRobotUnitType _type, [In] int _idx);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double GetCoeff([In] IRobotUnitType _type);

        /// <summary>
        /// Takes no arguments and returns nothing, so any effect is visible only through the other
        /// members or the events.
        /// </summary>
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("B3DCA3DD-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotUniversalResultAccessClass : IRobotUniversalResultAccess, RobotUniversalResultAccess
    {
        /// <summary>
        /// Reset takes no arguments. SetDirX and GetDirX form a pair around the local x-direction
        /// settings.
        /// </summary>
        [DispId(1610743842)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Reset();

        [DispId(1610743843)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetDirX([In] IRobotObjLocalXDirDefinitionType _def_type, [In] double _x, [In] double _y, [In] double _z);

        /// <summary>
        /// Returns the definition type that SetDirX takes and gives the vector back through three
        /// out doubles.
        /// </summary>
        [DispId(1610743844)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern IRobotObjLocalXDirDefinitionType GetDirX([Out] out double _x, [Out] out double _y, [Out] out double _z);

        /// <summary>
        /// Gives its three result values through out parameters in one call rather than returning a
        /// structure.
        /// </summary>
        [DispId(1610743848)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ResultValue3D([Out] out double _val1, [Out] out double _val2, [Out] out double _val3);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [Guid("B3DCA37B-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotValuesArrayClass : IRobotValuesArray, RobotValuesArray
    {
        /// <summary>
        /// SetSize takes the element count. Set and Get then address elements by an int idx, one
        /// double at a time.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetSize([In] int Count);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Set([In] int idx, [In] double val);

        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double Get([In] int idx);
    }
}

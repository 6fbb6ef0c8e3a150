/*
 * Declares managed bindings for COM classes of an object-model server. Each class is marked
 * ComImport with a Guid, so an instance binds to the native coclass with that class ID, and every
 * method is an extern InternalCall whose work happens in the server. ClassInterfaceType.None means
 * no class interface is generated, so members are reached through the interfaces each class lists.
 * The MarshalAs attributes drive the runtime's conversions: strings become BSTRs, typed references
 * become COM interface pointers, and untyped results come back as IDispatch objects for the caller
 * to cast. No managed state is kept, so call order and the meaning of returned numbers are set by
 * the server.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Security.Permissions;
    
    
    /// <summary>
    /// Object server for the model: most of its methods take or return an int object number, and
    /// the rest work on selections, points arrays or text selections. Creation methods build
    /// solids, curves and objects on finite elements, and the remaining members query geometry
    /// sizes, names, hosting and structural type.
    /// </summary>
    [Guid("B3DCA42E-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjObjectServerClass : IRobotObjObjectServer, RobotObjObjectServer
    {
        
        /// <summary>
        /// Each DispId ties its method to the member the server exposes through IDispatch, so
        /// editing one sends late-bound calls to a different or missing member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern int Exist([In()] int obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotDataObject Get([In()] int obj_num);
        
        /// <summary>
        /// GetMany narrows the result to a RobotSelection passed as an interface pointer, while
        /// GetAll takes nothing; both hand back an IRobotCollection from the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection GetMany([In(), MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection GetAll();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern void Delete([In()] int obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern void DeleteMany([In(), MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel);
        
        /// <summary>
        /// The label name crosses as a BSTR and the label type as a plain enum value; RemoveLabel
        /// takes the same selection and type but no name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void SetLabel([In(), MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel, [In()] IRobotLabelType lab_type, [In(), MarshalAs(UnmanagedType.BStr)] string lab_name);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void RemoveLabel([In(), MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel, [In()] IRobotLabelType lab_type);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotObjObject Create([In()] int num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern int FindWithId([In()] int unique_id);
        
        /// <summary>
        /// The default for _is_volume is compiled into each caller, so changing it here has no
        /// effect until callers are rebuilt.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotObjObject CreateCube([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points, [In()] bool _has_base, [In()] bool _has_top, [In()] int _divisions, [In()] bool _is_volume = true);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotObjObject CreateCylinder([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points, [In()] bool _has_base, [In()] bool _has_top, [In()] int _divisions, [In()] int _sides, [In()] bool _is_volume = true);
        
        /// <summary>
        /// Parameter order differs from CreateCube and CreateCylinder: _has_top comes last with a
        /// default of true instead of after _has_base. A positional call copied from
        /// CreateCylinder(n, pts, true, false, 8, 12) would, as CreateCone(n, pts, true, false, 8,
        /// 12), fail to compile because false lands on _divisions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotObjObject CreateCone([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points, [In()] bool _has_base, [In()] int _divisions, [In()] int _sides, [In()] bool _is_volume = true, [In()] bool _has_top = true);
        
        /// <summary>
        /// The element list is passed as text rather than as a selection object, and numbering of
        /// what is created is seeded by _first_number; the numbers come back as a
        /// RobotNumbersCollection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNumbersCollection CreateOnFiniteElems([In(), MarshalAs(UnmanagedType.BStr)] string _finite_elems, [In()] int _first_number);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void CreatePolyline([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        public virtual extern void CreateContour([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points);
        
        /// <summary>
        /// When _creation_type is omitted, the compiled default I_GADM_CENTER_BEGIN_END is sent, so
        /// the points array is read under that definition method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        public virtual extern void CreateArc([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points, [In()] IRobotGeoArcDefinitionMethod _creation_type = IRobotGeoArcDefinitionMethod.I_GADM_CENTER_BEGIN_END);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern void CreateCircle([In()] int _number, [In(), MarshalAs(UnmanagedType.Interface)] RobotPointsArray _points);
        
        /// <summary>
        /// Begin and End carry no token or handle, so any bracketing is matched only by the order
        /// of calls on the same server object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void BeginMultiOperation();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        public virtual extern void EndMultiOperation();
        
        /// <summary>
        /// _part_idx defaults to 0 for both CalcArea and CalcVol; the part classes below offer
        /// parameterless versions computed on a single part.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        public virtual extern double CalcArea([In()] int _obj_num, [In()] int _part_idx = 0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        public virtual extern double CalcVol([In()] int _obj_num, [In()] int _part_idx = 0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809363)]
        public virtual extern bool IsVolume([In()] int _obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In()] int _obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetNameTemplate([In()] int _obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        public virtual extern void SetNameTemplate([In()] int _obj_num, [In(), MarshalAs(UnmanagedType.BStr)] string _name_tmpl);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        public virtual extern int GetUniqueId([In()] int _obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotObjObject CreateSolid([In()] int _number, [In(), MarshalAs(UnmanagedType.BStr)] string _objlist);
        
        /// <summary>
        /// Returns nothing: the caller supplies the RobotFiniteElementDataSet and the server fills
        /// it through the interface pointer, while the objects are chosen by a text selection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809369)]
        public virtual extern void GetFiniteElemsData([In(), MarshalAs(UnmanagedType.BStr)] string _obj_sel_txt, [In(), MarshalAs(UnmanagedType.Interface)] RobotFiniteElementDataSet _ret_data);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        public virtual extern IRobotObjectStructuralType GetStructuralType([In()] int _obj_num);
        
        /// <summary>
        /// The setter takes a text selection and so can apply to several objects, while
        /// GetStructuralType reads one object number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        public virtual extern void SetStructuralType([In(), MarshalAs(UnmanagedType.BStr)] string _obj_sel, [In()] IRobotObjectStructuralType _str_type);
        
        /// <summary>
        /// Hosting is exposed twice: per object through GetHost and SetHost with an int host
        /// number, and per host through the hosted-objects pair, which moves the set as a
        /// RobotSelection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809372)]
        public virtual extern int GetHost([In()] int _obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809373)]
        public virtual extern void SetHost([In()] int _obj_num, [In()] int _host_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809374)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection GetHostedObjects([In()] int _obj_num);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809375)]
        public virtual extern void SetHostedObjects([In()] int _obj_num, [In(), MarshalAs(UnmanagedType.Interface)] RobotSelection _hosted_objs);
        
        /// <summary>
        /// Like SetStructuralType, this takes a text selection plus a flag, and
        /// GetAnalyzeTTMethodEnabled reports the enabled objects as a RobotSelection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809376)]
        public virtual extern void SetAnalyzeTTMethod([In(), MarshalAs(UnmanagedType.BStr)] string _objs, [In()] bool _analyze);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809377)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection GetAnalyzeTTMethodEnabled();
    }
    
    /// <summary>
    /// Meshing operation bound to its coclass: Clear resets it and Add takes an int named Point
    /// together with a RobotGeoPoint3D vector.
    /// </summary>
    [Guid("B3DCA424-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjOperMeshingClass : IRobotObjOperMeshing, RobotObjOperMeshing
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern void Clear();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern void Add([In()] int Point, [In(), MarshalAs(UnmanagedType.Interface)] RobotGeoPoint3D vect);
    }
    
    /// <summary>
    /// Collection whose only declared member is Get with DispId 2, returning an IDispatch object.
    /// Callers must cast it to the expected interface, and a cast the COM object rejects throws
    /// InvalidCastException.
    /// </summary>
    [Guid("B3DCA42B-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjOperationCollectionClass : IRobotCollection, RobotObjOperationCollection
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Get([In()] int idx);
    }
    
    /// <summary>
    /// Part binding that exposes geometry and its own area and volume without arguments. Its
    /// CalcArea and CalcVol use DispIds 1610809346 and 1610809347, the same as
    /// RobotObjPartReferenceClass but not RobotObjPartMainClass.
    /// </summary>
    [Guid("B3DCA427-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjPartClass : IRobotObjPart2, RobotObjPart
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotGeoObject GetGeometry();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern double CalcArea();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern double CalcVol();
    }
    
    /// <summary>
    /// Main part binding: besides geometry and measurements it keeps a list of modifications. Its
    /// CalcArea and CalcVol sit at DispIds 1610809356 and 1610809357, so late-bound code cannot
    /// reuse the numbers from the other part classes.
    /// </summary>
    [Guid("B3DCA428-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjPartMainClass : IRobotObjPartMain, RobotObjPartMain
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotGeoObject GetGeometry();
        
        /// <summary>
        /// ClearModifications and AddModification are the only ways this binding changes the list;
        /// AddModification passes the definition as an IRobotObjModification interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern void ClearModifications();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void AddModification([In(), MarshalAs(UnmanagedType.Interface)] IRobotObjModification _mod_def);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern double CalcArea();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern double CalcVol();
    }
    
    /// <summary>
    /// Reference part binding with the same three members and DispIds as RobotObjPartClass, but
    /// bound to its own class ID.
    /// </summary>
    [Guid("B3DCA429-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjPartReferenceClass : IRobotObjPartReference, RobotObjPartReference
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotGeoObject GetGeometry();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern double CalcArea();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern double CalcVol();
    }
    
    /// <summary>
    /// Label collection with the same single Get member and DispId 2 as the operation collection,
    /// so the same casting rule applies to its items.
    /// </summary>
    [Guid("B3DCA398-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjectLabelCollectionClass : IRobotCollection, RobotObjectLabelCollection
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Get([In()] int idx);
    }
    
    /// <summary>
    /// Array of COM objects sized by SetSize and filled or read by index; the valid index range is
    /// decided by the server.
    /// </summary>
    [Guid("B3DCA37E-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotObjectsArrayClass : IRobotObjectsArray, RobotObjectsArray
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern void SetSize([In()] int Count);
        
        /// <summary>
        /// The stored value is marshaled as IDispatch, so it must be a COM-visible object that
        /// exposes that interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        public virtual extern void Set([In()] int idx, [In(), MarshalAs(UnmanagedType.IDispatch)] object Object);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Get([In()] int idx);
    }
    
    /// <summary>
    /// Page setup binding whose template operations report the server's outcome as a bool rather
    /// than by throwing.
    /// </summary>
    [Guid("B3DCA38A-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotPageSetupClass : IRobotPageSetup, RobotPageSetup
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743843)]
        public virtual extern bool SaveAs([In(), MarshalAs(UnmanagedType.BStr)] string _template_name);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743844)]
        public virtual extern bool Load([In(), MarshalAs(UnmanagedType.BStr)] string _template_name);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743845)]
        public virtual extern bool Save();
        
        /// <summary>
        /// Template names are read one at a time by int index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743846)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetTemplateName([In()] int _idx);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743847)]
        public virtual extern bool LoadCurrent();
    }
    
    /// <summary>
    /// Panel cut manager: Create returns a new RobotPanelCut object, Store saves a cut under a
    /// name, and Find looks a name up and returns an int. Get, GetName and Remove each take an int
    /// index.
    /// </summary>
    [Guid("520694C9-489E-46D2-94F1-2FE9493F4AB7")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotPanelCutMngrClass : IRobotPanelCutMngr, RobotPanelCutMngr
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotPanelCut Get([In()] int _idx);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotPanelCut Create();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern int Find([In(), MarshalAs(UnmanagedType.BStr)] string _cut_name);
        
        /// <summary>
        /// The cut and its name are passed separately, as an interface pointer and a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern void Store([In(), MarshalAs(UnmanagedType.Interface)] RobotPanelCut _cut, [In(), MarshalAs(UnmanagedType.BStr)] string _name);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In()] int _idx);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void Remove([In()] int _idx);
    }
}

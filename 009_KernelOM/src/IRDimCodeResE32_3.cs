/*
 * Declares a COM-imported interface through which managed code reads 55 double values from an
 * object on the COM side. No member has a setter or takes arguments, so the interface itself
 * imposes no order of calls between them. The runtime binds a managed reference to this interface
 * by the GUID below. Calls then go either early-bound, through a vtable slot taken from
 * declaration order, or late-bound, through IDispatch using the DispId on each member. The DispIds
 * run without gaps from 0x60020000 to 0x60020036 in declaration order, and each getter repeats its
 * property's id.
 */
namespace KernelOM
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The value 4160 is 0x1040, the TypeLibTypeFlags FDual (0x40) plus FDispatchable (0x1000), so
    /// the interface can be called both through its vtable and through IDispatch. The GUID is the
    /// interface id used in QueryInterface, so if it changes, casting a COM object to this
    /// interface fails at run time with an InvalidCastException.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("F15CF924-F780-4FCE-8975-A44D90DF4175")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IRDimCodeResE32_3
    {
        
        /// <summary>
        /// DispId 0x60020000 starts the sequence. In a dual ComImport interface the first declared
        /// member takes the first vtable slot after the seven IUnknown and IDispatch methods.
        /// Inserting, removing or reordering members shifts every later slot, and early-bound reads
        /// then land on the wrong getter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020000)))]
        double LatBuckCoefKc
        {
            // InternalCall means the getter has no managed body and the runtime routes the read to
            // the COM object. PreserveSig is not set, so a failing HRESULT from that object
            // surfaces as an exception instead of a returned code.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020000)))]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Лямбда
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020001)))]
        double LatBuckSlendLamLt0
        {
            // The getter's DispId must equal the property's, 0x60020001, because late-bound
            // callers resolve the read by this number, so the two must be edited together.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020001)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Beta
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020002)))]
        double LatBuckParamBetalt
        {
            // This is index 2 in the run (0x60020002 minus 0x60020000). Like every member here, it
            // has no set accessor, so this interface offers no way to write it.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020002)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// The id 0x60020003 follows directly on the previous one, keeping the run unbroken;
        /// declaration position 3 and DispId index 3 agree here, as they do for every member of
        /// this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020003)))]
        double LatBuckParamFlt
        {
            // The short attribute name MethodImpl used from here on refers to the same
            // MethodImplAttribute spelled out in full on the first getter, and both set the same
            // InternalCall flag.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020003)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 4 in the run. A double crosses the boundary as an 8-byte IEEE value, VT_R8 when
        /// read through IDispatch, so no conversion takes place on the managed side.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020004)))]
        double LatBuckCoeffXltmod
        {
            // With only a get accessor declared, any C# assignment to this property is a
            // compile-time error rather than a run-time failure.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020004)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 5 (0x60020005); its early-bound slot is the sixth after the IDispatch methods,
        /// which is why its position among the declarations matters as much as its id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020005)))]
        double LatBuckParamKfl
        {
            // Same pattern as every getter: the DispId repeats the property's and InternalCall
            // leaves the body to the runtime.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020005)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 6 of the ten LatBuck-prefixed members that open the interface, which occupy ids
        /// 0x60020000 through 0x60020009.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020006)))]
        double LatBuckCurvelt
        {
            // The getter id 0x60020006 must stay paired with the property id above.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020006)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 7. OveralStabParamAlt further down ends in the same letters but is a separate
        /// member with its own id, 0x60020012 (index 18), so each returns its own value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020007)))]
        double LatBuckParamAlt
        {
            // Getter for index 7, with no managed body, as for all the others.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020007)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 8 (0x60020008), the ninth LatBuck-prefixed member.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020008)))]
        double LatBuckFlanRadiusIflt
        {
            // The read goes straight to the COM object; nothing is cached on the managed side by
            // this declaration.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020008)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 9 closes the LatBuck run. Although the name differs in kind from its neighbours,
        /// its type is double like every other member, and callers receive it as such.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020009)))]
        double LatBuckMethod
        {
            // Getter id 0x60020009 matches the property.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020009)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Критическая сила Эйлера Ncry
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000a)))]
        double BuckCritEulerForcNcry
        {
            // This is the first of three BuckCritEuler members with ids 0x6002000a to 0x6002000c,
            // which are indexes 10 to 12 in decimal because the ids are written in hexadecimal.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000a)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Критическая сила Эйлера Ncrz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000b)))]
        double BuckCritEulerForcNcrz
        {
            // Index 11 (0x6002000b); the getter repeats that id for late binding.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000b)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Критическая сила Эйлера Ncrt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000c)))]
        double BuckCritEulerForcNcrt
        {
            // Index 12 (0x6002000c) ends the BuckCritEuler group.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000c)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр my
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000d)))]
        double OveralStabParamMiy
        {
            // The OveralStabParam run begins at index 13 (0x6002000d) and, with the members up to
            // OveralStabParamAlt, covers ids 0x6002000d through 0x60020012.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000d)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр mz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000e)))]
        double OveralStabParamMiz
        {
            // Index 14 (0x6002000e).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000e)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр wy
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000f)))]
        double OveralStabParamWy
        {
            // Index 15 (0x6002000f), the last id before the low hex digits roll over to
            // 0x60020010.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002000f)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр wz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020010)))]
        double OveralStabParamWz
        {
            // Index 16 (0x60020010); the id carries into the next hex digit, but the sequence
            // stays contiguous.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020010)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр lab
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020011)))]
        double OveralStabParamLab0
        {
            // Index 17 (0x60020011).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020011)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр alt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020012)))]
        double OveralStabParamAlt
        {
            // Index 18 (0x60020012) is distinct from LatBuckParamAlt at index 7, despite the
            // similar name.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020012)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Сmy0
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020013)))]
        double MomDistrCoefCmy0
        {
            // Five MomDistrCoef members follow, with ids 0x60020013 to 0x60020017, which are
            // indexes 19 to 23.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020013)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Cmz0
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020014)))]
        double MomDistrCoefCmz0
        {
            // Index 20 (0x60020014).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020014)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Cmy
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020015)))]
        double MomDistrCoefCmy
        {
            // Index 21 (0x60020015) is a separate member from the one at index 19, whose name adds
            // a trailing 0.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020015)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Cmz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020016)))]
        double MomDistrCoefCmz
        {
            // Index 22 (0x60020016).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020016)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Cmlt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020017)))]
        double MomDistrCoefCmlt
        {
            // Index 23 (0x60020017) ends the MomDistrCoef group.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020017)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Cyy
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020018)))]
        double OveralStabCyy
        {
            // Four OveralStab members with two-letter suffixes take ids 0x60020018 to 0x6002001b,
            // which are indexes 24 to 27.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020018)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Cyz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020019)))]
        double OveralStabCyz
        {
            // Index 25 (0x60020019).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020019)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Czy
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001a)))]
        double OveralStabCzy
        {
            // Index 26 (0x6002001a).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001a)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр Czz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001b)))]
        double OveralStabCzz
        {
            // Index 27 (0x6002001b).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001b)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр blt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001c)))]
        double OveralStabParamBlt
        {
            // Four more OveralStabParam members follow, ids 0x6002001c to 0x6002001f, indexes 28
            // to 31.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001c)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр clt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001d)))]
        double OveralStabParamClt
        {
            // Index 29 (0x6002001d).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001d)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр dlt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001e)))]
        double OveralStabParamDlt
        {
            // Index 30 (0x6002001e).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001e)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Параметр elt
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001f)))]
        double OveralStabParamElt
        {
            // Index 31 (0x6002001f).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002001f)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент kyy
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020020)))]
        double OveralStabKyy
        {
            // The four OveralStab k-coefficients take ids 0x60020020 to 0x60020023, which are
            // indexes 32 to 35.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020020)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент kyz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020021)))]
        double OveralStabKyz
        {
            // Index 33 (0x60020021).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020021)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент kzy
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020022)))]
        double OveralStabKzy
        {
            // Index 34 (0x60020022).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020022)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент kzz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020023)))]
        double OveralStabKzz
        {
            // Index 35 (0x60020023). The OneChord members below reuse these suffixes with a
            // trailing 1 or 2, but each is a separate member with its own id.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020023)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kyy1
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020024)))]
        double OneChordOveralStabKyy1
        {
            // Eight OneChord members follow, indexes 36 to 43 (0x60020024 to 0x6002002b): first
            // the four ending in 1, then the four ending in 2, in the same yy, yz, zy, zz order.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020024)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kyz1
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020025)))]
        double OneChordOveralStabKyz1
        {
            // Index 37 (0x60020025).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020025)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kzy1
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020026)))]
        double OneChordOveralStabKzy1
        {
            // Index 38 (0x60020026).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020026)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kzz1
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020027)))]
        double OneChordOveralStabKzz1
        {
            // Index 39 (0x60020027) closes the set ending in 1.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020027)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kyy2
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020028)))]
        double OneChordOveralStabKyy2
        {
            // Index 40 (0x60020028) opens the set ending in 2.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020028)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kyz2
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020029)))]
        double OneChordOveralStabKyz2
        {
            // Index 41 (0x60020029).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020029)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kzy2
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002a)))]
        double OneChordOveralStabKzy2
        {
            // Index 42 (0x6002002a).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002a)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Kzz2
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002b)))]
        double OneChordOveralStabKzz2
        {
            // Index 43 (0x6002002b) closes the OneChord group.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002b)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Позиция центра сдвига yS
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002c)))]
        double ShearCentrPositionYs
        {
            // This is the only ShearCentrPosition member, at index 44 (0x6002002c).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002c)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Проецированная длина волны гофра w
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002d)))]
        double CrgtdProfProjWaveLenW
        {
            // The ten CrgtdProf members that end the interface take indexes 45 to 54 (0x6002002d
            // to 0x60020036).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002d)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Реальная длина волны гофра s
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002e)))]
        double CrgtdProfRealWaveLenS
        {
            // Index 46 (0x6002002e).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002e)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Жесткость на изгиб Dx
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002f)))]
        double CrgtdProfFlexPrpStiffDx
        {
            // Index 47 (0x6002002f).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x6002002f)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Жесткость на изгиб Dz
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020030)))]
        double CrgtdProfFlexPrlStiffDz
        {
            // Index 48 (0x60020030).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020030)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// CrgtdProfStrsTaupig has no comment of its own; its id is 0x60020031, which is 0x60020000
        /// plus 0x31, index 49.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020031)))]
        double CrgtdProfStrsTaupig
        {
            // The getter repeats 0x60020031, keeping early and late binding on the same value.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020031)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Index 50 (0x60020032), the companion of the member above.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020032)))]
        double CrgtdProfStrsTaupil
        {
            // Getter id 0x60020032.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020032)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Гибкость Lampig
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020033)))]
        double CrgtdProfSlenLampig
        {
            // Index 51 (0x60020033).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020033)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Гибкость Lampil
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020034)))]
        double CrgtdProfSlenLampil
        {
            // Index 52 (0x60020034).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020034)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Xpig
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020035)))]
        double CrgtdProfCoefXpig
        {
            // Index 53 (0x60020035).
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020035)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Коэффициент Xpil
        [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020036)))]
        double CrgtdProfCoefXpil
        {
            // Index 54 (0x60020036) is the 55th and last member. A member added after it, with id
            // 0x60020037, leaves every earlier vtable slot where it is, whereas one added anywhere
            // else shifts them.
            [System.Runtime.InteropServices.DispIdAttribute(((int)(0x60020036)))]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
    }
}

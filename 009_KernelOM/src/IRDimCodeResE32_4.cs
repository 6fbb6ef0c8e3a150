/*
 * Declares a dual COM interface, bound by its GUID, through which managed code reads 66 get-only
 * numeric results from an object implemented outside .NET. No member sets a value. Each getter has
 * no managed body. The runtime callable wrapper forwards a call either through the vtable slot
 * fixed by declaration order or, for late-bound callers, through IDispatch using the DispId, which
 * rises by one per property from 1610743808 to 1610743873. Nine properties return int and the
 * other 57 return double. The TypeLibType argument combines FDual (64) and FDispatchable (4096)
 * into 4160, cast to short for the attribute's constructor.
 */
#pragma warning disable 1591

namespace KernelOM
{
    /// <summary>
    /// Интерфейс IRDimCodeResE32_4
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16) (((System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable) 
                | (System.Runtime.InteropServices.TypeLibTypeFlags.FDual))))]
    [System.Runtime.InteropServices.Guid("38BE37A5-DBBF-48F3-928B-6071D9748FF7")]
    [System.Runtime.InteropServices.ComImport()]
    public interface IRDimCodeResE32_4
    {
        /// <summary>
        /// IsFire is declared first, so on the early-bound path it takes vtable slot 7, right after
        /// the three IUnknown and four IDispatch methods a dual interface inherits. Every later
        /// property sits one slot further on, in declaration order. Reordering or inserting members
        /// shifts those slots, and calls then land on the wrong native method.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743808)]
        int IsFire
        {
            // The getter has no managed body; InternalCall makes the runtime supply it, and the
            // wrapper forwards the call to the COM object. A failure HRESULT from that object
            // surfaces as an exception rather than as a returned value.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743808)]
            get;
        }

        /// <summary>
        /// Fire is a separate member from IsFire, with its own DispId 1610743809. Nothing in this
        /// interface holds state, so every property read is a new call across the COM boundary.
        /// Copy a value into a local when it is needed many times.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743809)]
        double Fire
        {
            // The accessor repeats the property's DispId, as every member here does; an edit that
            // changes one number should change the other so both lookups agree.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743809)]
            get;
        }

        /// <summary>
        /// FireRedYealdFactKY0Y and FireRedYealdFactKY0Z form an adjacent pair at DispIds
        /// 1610743810 and 1610743811. Both are doubles, which cross the boundary as 8-byte
        /// floating-point values with no conversion.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743810)]
        double FireRedYealdFactKY0Y
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743810)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743811)]
        double FireRedYealdFactKY0Z
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743811)]
            get;
        }

        /// <summary>
        /// FireRedYoungFactKE0 follows the Y/Z pair at DispId 1610743812. Like every member here it
        /// has no setter, so managed code can read it but cannot change it through this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743812)]
        double FireRedYoungFactKE0
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743812)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743813)]
        double FireMatCoeffGF
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743813)]
            get;
        }

        /// <summary>
        /// FireAdapFactK1 and FireAdapFactK2 sit at offsets 6 and 7 from the first DispId, which
        /// puts them in vtable slots 13 and 14 once the seven inherited slots are added.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743814)]
        double FireAdapFactK1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743814)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743815)]
        double FireAdapFactK2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743815)]
            get;
        }

        /// <summary>
        /// FireMaxMembSurfaceTempOA and the two web temperatures after it are three separate calls.
        /// Reading them one after another gives no combined snapshot if the object's values change
        /// between the calls.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743816)]
        double FireMaxMembSurfaceTempOA
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743816)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743817)]
        double FireMaxHorWebInShearTempOAY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743817)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743818)]
        double FireMaxVerWebInShearTempOAZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743818)]
            get;
        }

        /// <summary>
        /// FireCritTempOACRIT and FireCritTime close the Fire-prefixed run, which spans 13 DispIds
        /// from 1610743808 to 1610743820.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743819)]
        double FireCritTempOACRIT
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743819)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743820)]
        double FireCritTime
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743820)]
            get;
        }

        /// <summary>
        /// IsThinWalled opens the run of thin-walled members at DispId 1610743821, which is offset
        /// 13 and slot 20. Because it is declared int, the value arrives as a plain 32-bit signed
        /// integer with no bool marshaling, and the interface fixes no set of allowed values.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743821)]
        int IsThinWalled
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743821)]
            get;
        }

        /// <summary>
        /// IsMesThinWallTooSlend and IsMesThinWallStiffIgnored are also int. The nine int members
        /// are scattered through the list, so check each member's declared type rather than
        /// inferring it from the name's group.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743822)]
        int IsMesThinWallTooSlend
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743822)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743823)]
        int IsMesThinWallStiffIgnored
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743823)]
            get;
        }

        /// <summary>
        /// ThinWallIsModifAeff, ThinWallIsModifWeffy and ThinWallIsModifWeffz are consecutive int
        /// members at DispIds 1610743824 to 1610743826, in slots 23 to 25.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743824)]
        int ThinWallIsModifAeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743824)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743825)]
        int ThinWallIsModifWeffy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743825)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743826)]
        int ThinWallIsModifWeffz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743826)]
            get;
        }

        /// <summary>
        /// The four moment values alternate ten and com, first for y and then for z, at DispIds
        /// 1610743827 to 1610743830. This y-ten, y-com, z-ten, z-com order is part of the binary
        /// layout and must be kept.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743827)]
        double ThinWallTensPartMomResistMcy_rdten
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743827)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743828)]
        double ThinWallCompPartMomResistMcy_rdcom
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743828)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743829)]
        double ThinWallTensPartMomResistMcz_rdten
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743829)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743830)]
        double ThinWallCompPartMomResistMcz_rdcom
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743830)]
            get;
        }

        /// <summary>
        /// Six values follow, Iyeff, Vyeff and Vpyeff and then Izeff, Vzeff and Vpzeff, at DispIds
        /// 1610743831 to 1610743836, each fetched by its own call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743831)]
        double ThinWallEffMomInerIyeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743831)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743832)]
        double ThinWallEffRightEdgeDistVyeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743832)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743833)]
        double ThinWallEffLeftEdgeDistVpyeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743833)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743834)]
        double ThinWallEffMomInerIzeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743834)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743835)]
        double ThinWallEffUpperEdgeDistVzeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743835)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743836)]
        double ThinWallEffLowerEdgeDistVpzeff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743836)]
            get;
        }

        /// <summary>
        /// The usage-factor getters from here to ThinWallSecUsageFactInteractNMV use DispIds
        /// 1610743837 to 1610743840. The suffixes 2 and 3 on NMy2, NMz2, NMyMz2 and the later
        /// NMyMz3 are parts of distinct names with their own DispIds, not indices into a shared
        /// array.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743837)]
        double ThinWallSecUsageFactNMy2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743837)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743838)]
        double ThinWallSecUsageFactNMz2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743838)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743839)]
        double ThinWallSecUsageFactNMyMz2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743839)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743840)]
        double ThinWallSecUsageFactInteractNMV
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743840)]
            get;
        }

        /// <summary>
        /// ThinWallMomIncreaseDmy and ThinWallMomIncreaseDmz form another y/z pair at 1610743841
        /// and 1610743842.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743841)]
        double ThinWallMomIncreaseDmy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743841)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743842)]
        double ThinWallMomIncreaseDmz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743842)]
            get;
        }

        /// <summary>
        /// ThinWallShearTotalStressTauTot and ThinWallSecUsageFactShearTauTot are not adjacent,
        /// because ThinWallSecUsageFactMisses sits between them. Regrouping them by name in source
        /// would move their slots.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743843)]
        double ThinWallShearTotalStressTauTot
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743843)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743844)]
        double ThinWallSecUsageFactMisses
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743844)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743845)]
        double ThinWallSecUsageFactShearTauTot
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743845)]
            get;
        }

        /// <summary>
        /// IsGravityLoad is an int placed among doubles at DispId 1610743846. That is offset 38
        /// from the first DispId, so its vtable slot is 7 + 38 = 45. Declaring it as another type
        /// would change how the return value is marshaled.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743846)]
        int IsGravityLoad
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743846)]
            get;
        }

        /// <summary>
        /// IsThinWalledPurlin, at 1610743847, is the last int member; every property after it
        /// returns double.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743847)]
        int IsThinWalledPurlin
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743847)]
            get;
        }

        /// <summary>
        /// ThinWallShearCentPosZS and ThinWallShearCentPosZJ are not adjacent: ThinWallMomInerIyz
        /// sits between them at 1610743849.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743848)]
        double ThinWallShearCentPosZS
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743848)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743849)]
        double ThinWallMomInerIyz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743849)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743850)]
        double ThinWallShearCentPosZJ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743850)]
            get;
        }

        /// <summary>
        /// ThinWallEqivLoadQhEd precedes ThinWallStiffCDA, ThinWallStiffCDC, ThinWallStiffCD and
        /// ThinWallStiffK, which use DispIds 1610743852 to 1610743855 in that order.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743851)]
        double ThinWallEqivLoadQhEd
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743851)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743852)]
        double ThinWallStiffCDA
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743852)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743853)]
        double ThinWallStiffCDC
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743853)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743854)]
        double ThinWallStiffCD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743854)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743855)]
        double ThinWallStiffK
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743855)]
            get;
        }

        /// <summary>
        /// ThinWallSpringSuppCoefR and ThinWallCorFactKr, at 1610743856 and 1610743857, are
        /// independent getters. Nothing in the interface ties one to the other.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743856)]
        double ThinWallSpringSuppCoefR
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743856)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743857)]
        double ThinWallCorFactKr
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743857)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743858)]
        double ThinWallLaterBendMomMfz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743858)]
            get;
        }

        /// <summary>
        /// The free-flange values Ifz, Wfz and Wfzp occupy DispIds 1610743859 to 1610743861. Wfz
        /// and Wfzp differ only by the trailing p, so pick the intended one with care.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743859)]
        double ThinWallSecAreaMomFreeFlanIfz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743859)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743860)]
        double ThinWallSecModulFreeFlanWfz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743860)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743861)]
        double ThinWallSecModulFreeFlanWfzp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743861)]
            get;
        }

        /// <summary>
        /// ThinWallCoefN1 through ThinWallCoefN4 are four separate properties at DispIds 1610743862
        /// to 1610743865, not an indexed property, so reading all four takes four calls into the
        /// COM object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743862)]
        double ThinWallCoefN1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743862)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743863)]
        double ThinWallCoefN2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743863)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743864)]
        double ThinWallCoefN3
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743864)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743865)]
        double ThinWallCoefN4
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743865)]
            get;
        }

        /// <summary>
        /// ThinWallBuckFreeFlanLengLfz, ThinWallRelSkendFreeFlanLamFz and
        /// ThinWallRedFactLatTorsBuckXLTF follow in that order at 1610743866 to 1610743868.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743866)]
        double ThinWallBuckFreeFlanLengLfz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743866)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743867)]
        double ThinWallRelSkendFreeFlanLamFz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743867)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743868)]
        double ThinWallRedFactLatTorsBuckXLTF
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743868)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743869)]
        double ThinWallSecUsageFactNMyMz3
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743869)]
            get;
        }

        /// <summary>
        /// ThinWallBuckUsageFactNMzMz, at 1610743870, is the last thin-walled member. The run that
        /// began with IsThinWalled spans 50 DispIds.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743870)]
        double ThinWallBuckUsageFactNMzMz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743870)]
            get;
        }

        /// <summary>
        /// PlastCoeffAlfaP starts the last three members, which carry no Fire or ThinWall prefix.
        /// It sits at DispId 1610743871, which is offset 63 and slot 70.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743871)]
        double PlastCoeffAlfaP
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743871)]
            get;
        }

        [System.Runtime.InteropServices.DispId(1610743872)]
        double MomDistrCoefCmy0LT
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743872)]
            get;
        }

        /// <summary>
        /// MomDistrCoefCmyLT is the last member, at DispId 1610743873 and slot 72 (offset 65 plus
        /// the seven inherited slots). A new member belongs after this one, with the next DispId,
        /// so that existing slots and IDs keep their positions.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743873)]
        double MomDistrCoefCmyLT
        {
            // The interface declares no methods, events or setters, so reading properties like
            // this one is the only interaction it offers with the underlying object.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1610743873)]
            get;
        }
    }
}

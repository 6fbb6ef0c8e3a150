/*
 * Declares a managed view of an existing COM interface, so that C# code can read values from a
 * native object that implements it. Nothing here computes anything. Each property is a getter with
 * no body, and every read is passed by the runtime's COM interop to the native object, which holds
 * and produces the values. A caller gets such an object elsewhere and casts it to this interface.
 * All 61 members are read-only and return either double or int, and each is tied to the native
 * type by its declaration order and its dispatch ID.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport means the runtime supplies no implementation. Casting a COM object to this
    /// interface makes the runtime call QueryInterface with the GUID below, and the cast fails with
    /// InvalidCastException if the object does not expose that GUID. TypeLibType 4160 is the
    /// TypeLibTypeFlags sum FDual (64) plus FDispatchable (4096). With no InterfaceType attribute
    /// the default is also dual, so the native slots come after the IDispatch methods.
    /// </summary>
    [ComImport()]
    [Guid("4CA26B03-1AC8-11D5-B063-00104B7DBED4")]
    [TypeLibType(((short)(4160)))]
    public  interface IRDimCodeResCM66
    {
        
        /// <summary>
        /// Dispatch IDs start at 1610743808 and rise by exactly one per property in declaration
        /// order, ending at 1610743868 on AllowStressRE: 1610743868 − 1610743808 = 60 steps, so 61
        /// members. The same ID is repeated on the property and on its getter. These IDs are used
        /// when the object is reached late-bound through IDispatch. Early-bound calls through this
        /// interface pick the native method by slot position instead.
        /// </summary>
        [DispId(1610743808)]
        int IsBuckY
        {
            // InternalCall marks the getter as supplied by the runtime's interop stub rather than
            // by C# code. Every read of IsBuckY is therefore a separate call into the COM object,
            // and the result is not kept on the managed side. PreserveSig is absent, so a failing
            // HRESULT from the native getter surfaces as an exception rather than as a return
            // value.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743808)]
            get;
        }

        /// <summary>
        /// IsBuckZ sits in the slot right after IsBuckY, and the Y and Z members are paired in
        /// adjacent slots throughout. Two neighbours have identical signatures, so swapping their
        /// declarations still compiles and runs. Each read would then silently return the other
        /// axis's value, because the vtable position, not the name, decides which native method
        /// runs.
        /// </summary>
        [DispId(1610743809)]
        int IsBuckZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743809)]
            get;
        }

        /// <summary>
        /// double maps directly to the native 8-byte floating-point type, so the value crosses the
        /// boundary without conversion.
        /// </summary>
        [DispId(1610743810)]
        double StrsShearY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743810)]
            get;
        }

        [DispId(1610743811)]
        double StrsShearZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743811)]
            get;
        }

        /// <summary>
        /// None of the properties declares a setter, so assigning to StrsMax or any other member
        /// from C# is a compile error. Values can only change on the native side.
        /// </summary>
        [DispId(1610743812)]
        double StrsMax
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743812)]
            get;
        }

        [DispId(1610743813)]
        double StrsMom
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743813)]
            get;
        }

        [DispId(1610743814)]
        double StrsTens
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743814)]
            get;
        }

        [DispId(1610743815)]
        double StrsComp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743815)]
            get;
        }

        /// <summary>
        /// The four edge members from here to StrsLftEdgeMZ alternate MY and MZ suffixes in the
        /// order Upr, Rgt, Low, Lft. The four tube members after them repeat the same order, and
        /// each must keep its slot exactly as declared.
        /// </summary>
        [DispId(1610743816)]
        double StrsUprEdgeMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743816)]
            get;
        }

        [DispId(1610743817)]
        double StrsRgtEdgeMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743817)]
            get;
        }

        [DispId(1610743818)]
        double StrsLowEdgeMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743818)]
            get;
        }

        [DispId(1610743819)]
        double StrsLftEdgeMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743819)]
            get;
        }

        [DispId(1610743820)]
        double StrsTubeUprMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743820)]
            get;
        }

        [DispId(1610743821)]
        double StrsTubeRgtMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743821)]
            get;
        }

        [DispId(1610743822)]
        double StrsTubeLowMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743822)]
            get;
        }

        [DispId(1610743823)]
        double StrsTubeLftMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743823)]
            get;
        }

        /// <summary>
        /// StrsTmp1 and StrsTmp2 are ordinary slots like the rest. Removing either would shift
        /// every later member up one slot, so all reads from StrsFinP1 onward would call the wrong
        /// native method.
        /// </summary>
        [DispId(1610743824)]
        double StrsTmp1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743824)]
            get;
        }

        [DispId(1610743825)]
        double StrsTmp2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743825)]
            get;
        }

        /// <summary>
        /// The numbered groups run 1 to 4 in slot order: StrsFinP, then StrsTubeFinP, StrsP and
        /// StrsTubeP. Inserting a member inside a group moves every declaration below it.
        /// </summary>
        [DispId(1610743826)]
        double StrsFinP1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743826)]
            get;
        }

        [DispId(1610743827)]
        double StrsFinP2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743827)]
            get;
        }

        [DispId(1610743828)]
        double StrsFinP3
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743828)]
            get;
        }

        [DispId(1610743829)]
        double StrsFinP4
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743829)]
            get;
        }

        [DispId(1610743830)]
        double StrsTubeFinP1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743830)]
            get;
        }

        [DispId(1610743831)]
        double StrsTubeFinP2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743831)]
            get;
        }

        [DispId(1610743832)]
        double StrsTubeFinP3
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743832)]
            get;
        }

        [DispId(1610743833)]
        double StrsTubeFinP4
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743833)]
            get;
        }

        /// <summary>
        /// StrsP1 follows StrsTubeFinP4 directly. The DispId sequence has no gap here, so the four
        /// P groups occupy 16 consecutive IDs, from 1610743826 to 1610743841.
        /// </summary>
        [DispId(1610743834)]
        double StrsP1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743834)]
            get;
        }

        [DispId(1610743835)]
        double StrsP2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743835)]
            get;
        }

        [DispId(1610743836)]
        double StrsP3
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743836)]
            get;
        }

        [DispId(1610743837)]
        double StrsP4
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743837)]
            get;
        }

        [DispId(1610743838)]
        double StrsTubeP1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743838)]
            get;
        }

        [DispId(1610743839)]
        double StrsTubeP2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743839)]
            get;
        }

        [DispId(1610743840)]
        double StrsTubeP3
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743840)]
            get;
        }

        [DispId(1610743841)]
        double StrsTubeP4
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743841)]
            get;
        }

        /// <summary>
        /// The Buck members from here to BuckImpCoefKFZ continue the same paired Y and Z layout in
        /// adjacent slots. Each DispId is still one more than the member before it.
        /// </summary>
        [DispId(1610743842)]
        double BuckSlendY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743842)]
            get;
        }

        [DispId(1610743843)]
        double BuckSlendZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743843)]
            get;
        }

        [DispId(1610743844)]
        double BuckStrsKY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743844)]
            get;
        }

        [DispId(1610743845)]
        double BuckStrsKZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743845)]
            get;
        }

        [DispId(1610743846)]
        double BuckMiY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743846)]
            get;
        }

        [DispId(1610743847)]
        double BuckMiZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743847)]
            get;
        }

        [DispId(1610743848)]
        double BuckCoefKY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743848)]
            get;
        }

        [DispId(1610743849)]
        double BuckCoefKZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743849)]
            get;
        }

        /// <summary>
        /// BuckCoefK1YZ is a single slot placed between the K and K1 pairs, not half of a pair.
        /// BuckCoefK1Y and BuckCoefK1Z follow it in the next two slots.
        /// </summary>
        [DispId(1610743850)]
        double BuckCoefK1YZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743850)]
            get;
        }

        [DispId(1610743851)]
        double BuckCoefK1Y
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743851)]
            get;
        }

        [DispId(1610743852)]
        double BuckCoefK1Z
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743852)]
            get;
        }

        [DispId(1610743853)]
        double BuckImpCoefKFY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743853)]
            get;
        }

        [DispId(1610743854)]
        double BuckImpCoefKFZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743854)]
            get;
        }

        /// <summary>
        /// The LTBuck members run from LTBuckC at DispId 1610743855 to LTBuckLengthLDprim at
        /// 1610743866. The int member LTBuckLowUp sits among them and must stay in its own
        /// position.
        /// </summary>
        [DispId(1610743855)]
        double LTBuckC
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743855)]
            get;
        }

        [DispId(1610743856)]
        double LTBuckD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743856)]
            get;
        }

        [DispId(1610743857)]
        double LTBuckBeta
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743857)]
            get;
        }

        [DispId(1610743858)]
        double LTBuckB
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743858)]
            get;
        }

        [DispId(1610743859)]
        double LTBuckStrsSigD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743859)]
            get;
        }

        [DispId(1610743860)]
        double LTBuckLambda0
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743860)]
            get;
        }

        [DispId(1610743861)]
        double LTBuckCoefKD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743861)]
            get;
        }

        /// <summary>
        /// LTBuckCoefKDorg has its own slot and DispId, separate from LTBuckCoefKD just above.
        /// Reading one never yields the other unless the native object returns the same number for
        /// both.
        /// </summary>
        [DispId(1610743862)]
        double LTBuckCoefKDorg
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743862)]
            get;
        }

        [DispId(1610743863)]
        double LTBuckCprim
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743863)]
            get;
        }

        [DispId(1610743864)]
        double LTBuckLengthLD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743864)]
            get;
        }

        /// <summary>
        /// Keep this type as int. The marshaller reads exactly what the declaration states, and
        /// bool on a COM interface is marshalled by default as a two-byte VARIANT_BOOL, not a
        /// four-byte integer. The same holds for IsBuckY and IsBuckZ.
        /// </summary>
        [DispId(1610743865)]
        int LTBuckLowUp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743865)]
            get;
        }

        /// <summary>
        /// LTBuckLengthLDprim comes after LTBuckLowUp rather than next to LTBuckLengthLD. Its
        /// position here, not its name, decides which native getter a read reaches.
        /// </summary>
        [DispId(1610743866)]
        double LTBuckLengthLDprim
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743866)]
            get;
        }

        /// <summary>
        /// EffRatio and AllowStressRE occupy the last two declared slots.
        /// </summary>
        [DispId(1610743867)]
        double EffRatio
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743867)]
            get;
        }

        /// <summary>
        /// AllowStressRE ends the declared slots at DispId 1610743868. A member appended after it
        /// is valid only if the native type really exposes a method at the next position. Otherwise
        /// an early-bound call through that slot has no matching native method behind it.
        /// </summary>
        [DispId(1610743868)]
        double AllowStressRE
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(1610743868)]
            get;
        }
    }
}

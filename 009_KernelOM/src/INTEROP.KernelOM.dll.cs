/*
 * Declares a read-only COM result interface whose sixty-six properties pass double and int values
 * from an unmanaged KernelOM object to managed callers. The runtime supplies every getter through
 * COM interop, so no managed code runs behind these members. An instance is obtained by casting a
 * runtime-callable wrapper of the native object to this interface. Properties take consecutive
 * dispatch ids in declaration order, and the same order fixes the vtable slots, so declaration
 * order is part of the binary contract with the native side. Disabling warning CS1591 stops the
 * compiler from flagging the many public members that have no XML documentation.
 */
#pragma warning disable CS1591

namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport marks the interface as defined in unmanaged code, and the Guid is the interface id
    /// that QueryInterface receives when a COM object is cast to it, so changing either makes the
    /// cast fail. The TypeLibType value 4160 is TypeLibTypeFlags.FDispatchable (4096) plus FDual
    /// (64). With no InterfaceType attribute the runtime treats the interface as dual, so
    /// early-bound calls go through vtable slots after the seven IUnknown and IDispatch methods,
    /// while late-bound clients use the dispatch ids.
    /// </summary>
    [ComImport()]
    [Guid("3CEFAEF6-764D-4B0B-A4F5-0F5C08E2D217")]
    [TypeLibType(((short)(4160)))]
    public interface IRDimCodeResANS_2
    {
        /// <summary>
        /// Dispatch ids start at 1610743808 and rise by one per property in declaration order, so
        /// the property at zero-based position N has id 1610743808 + N. This one is position 0, and
        /// SecPlastModulusWplZ below is 1610743809.
        /// </summary>
        [DispId(1610743808)]
        double SecPlastModulusWplY
        {
            // InternalCall with no body means the runtime binds the getter to its COM slot.
            // MarshalAs R8 returns an 8-byte IEEE double matching the C# double. The getter
            // repeats the property's dispatch id, as every accessor in this interface does.
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743808)]
            get;
        }
        
        /// <summary>
        /// The Y and Z variants are separate properties fetched by separate COM calls, and nothing
        /// in the interface ties their values together.
        /// </summary>
        [DispId(1610743809)]
        double SecPlastModulusWplZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743809)]
            get;
        }
        
        [DispId(1610743810)]
        double SecElastModulusWelY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743810)]
            get;
        }
        
        [DispId(1610743811)]
        double SecElastModulusWelZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743811)]
            get;
        }
        
        /// <summary>
        /// The compression and tension variants for each axis take four consecutive slots, ids
        /// 1610743812 through 1610743815, and each is read on its own.
        /// </summary>
        [DispId(1610743812)]
        double SecCompElastModulusWelYC
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743812)]
            get;
        }
        
        [DispId(1610743813)]
        double SecTensElastModulusWelYC
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743813)]
            get;
        }
        
        [DispId(1610743814)]
        double SecCompElastModulusWelZC
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743814)]
            get;
        }
        
        [DispId(1610743815)]
        double SecTensElastModulusWelZC
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743815)]
            get;
        }
        
        /// <summary>
        /// UtilFactor sits at position 8, so 1610743808 + 8 gives the 1610743816 seen here. If a
        /// property were inserted above it, its vtable slot would shift and no longer match the
        /// native object, even if the dispatch ids were kept.
        /// </summary>
        [DispId(1610743816)]
        double UtilFactor
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743816)]
            get;
        }
        
        /// <summary>
        /// This is a separate property from UtilFactor, and this interface declares no Y
        /// counterpart for it.
        /// </summary>
        [DispId(1610743817)]
        double UtilFactorShearZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743817)]
            get;
        }
        
        /// <summary>
        /// StressTorsShearY and StressTorsShearZ, ids 1610743818 and 1610743819, come just before
        /// the first int member, which breaks the run of doubles at position 12.
        /// </summary>
        [DispId(1610743818)]
        double StressTorsShearY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743818)]
            get;
        }
        
        [DispId(1610743819)]
        double StressTorsShearZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743819)]
            get;
        }
        
        /// <summary>
        /// This is the first int member. Int getters carry no MarshalAs, so default marshalling
        /// returns a 32-bit signed integer. The meaning of each value comes from the native side,
        /// and nothing here maps it to names or checks its range.
        /// </summary>
        [DispId(1610743820)]
        int UpOrLowFlanInCompress
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743820)]
            get;
        }
        
        [DispId(1610743821)]
        double StressVarProfFbg
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743821)]
            get;
        }
        
        [DispId(1610743822)]
        double StressVarProfFsg
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743822)]
            get;
        }
        
        [DispId(1610743823)]
        double StressVarProfFwg
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743823)]
            get;
        }
        
        [DispId(1610743824)]
        double TorsInertiaMom
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743824)]
            get;
        }
        
        [DispId(1610743825)]
        double StressComprFa
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743825)]
            get;
        }
        
        /// <summary>
        /// StressShearFvY, StressShearFvZ and StressTorsFvT form a block at ids 1610743826 to
        /// 1610743828. It is followed by six stress values, 1610743829 to 1610743834, whose Y and Z
        /// members alternate.
        /// </summary>
        [DispId(1610743826)]
        double StressShearFvY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743826)]
            get;
        }
        
        [DispId(1610743827)]
        double StressShearFvZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743827)]
            get;
        }
        
        [DispId(1610743828)]
        double StressTorsFvT
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743828)]
            get;
        }
        
        [DispId(1610743829)]
        double StressFlexComprFlanFbcY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743829)]
            get;
        }
        
        [DispId(1610743830)]
        double StressFlexComprFlanFbcZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743830)]
            get;
        }
        
        [DispId(1610743831)]
        double StressFlexTensFlanFbcY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743831)]
            get;
        }
        
        [DispId(1610743832)]
        double StressFlexTensFlanFbcZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743832)]
            get;
        }
        
        [DispId(1610743833)]
        double StressFlexFbY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743833)]
            get;
        }
        
        [DispId(1610743834)]
        double StressFlexFbZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743834)]
            get;
        }
        
        /// <summary>
        /// SecCompFlangeClass through SecClass are seven consecutive int properties at positions 27
        /// to 33, ids 1610743835 to 1610743841. Like the other int members, they are raw values
        /// passed through unchanged.
        /// </summary>
        [DispId(1610743835)]
        int SecCompFlangeClass
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743835)]
            get;
        }
        
        [DispId(1610743836)]
        int SecCompWebClass
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743836)]
            get;
        }
        
        [DispId(1610743837)]
        int SecFlexFlangeClassY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743837)]
            get;
        }
        
        [DispId(1610743838)]
        int SecFlexWebClassY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743838)]
            get;
        }
        
        [DispId(1610743839)]
        int SecFlexFlangeClassZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743839)]
            get;
        }
        
        [DispId(1610743840)]
        int SecFlexWebClassZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743840)]
            get;
        }
        
        [DispId(1610743841)]
        int SecClass
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743841)]
            get;
        }
        
        /// <summary>
        /// The doubles from here come in groups: one slenderness value followed by six properties
        /// whose names carry Lim. The interface does not compare them, so any test of one against
        /// the others happens in the native object or in calling code.
        /// </summary>
        [DispId(1610743842)]
        double SecFlangeSlend
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743842)]
            get;
        }
        
        [DispId(1610743843)]
        double SecLimFlanSlendNonCompactXrN
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743843)]
            get;
        }
        
        [DispId(1610743844)]
        double SecLimFlanSlendCompactXrN
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743844)]
            get;
        }
        
        [DispId(1610743845)]
        double SecLimFlanSlendNonCompactXrmY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743845)]
            get;
        }
        
        [DispId(1610743846)]
        double SecLimFlanSlendCompactXpmY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743846)]
            get;
        }
        
        [DispId(1610743847)]
        double SecLimFlanSlendNonCompactXrmZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743847)]
            get;
        }
        
        [DispId(1610743848)]
        double SecLimFlanSlendCompactXpmZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743848)]
            get;
        }
        
        /// <summary>
        /// SecWebSlend at 1610743849 opens the web group with the same layout as the flange group:
        /// one value, then six Lim properties at 1610743850 to 1610743855.
        /// </summary>
        [DispId(1610743849)]
        double SecWebSlend
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743849)]
            get;
        }
        
        [DispId(1610743850)]
        double SecLimWebSlendNonCompactYrN
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743850)]
            get;
        }
        
        [DispId(1610743851)]
        double SecLimWebSlendCompactYrN
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743851)]
            get;
        }
        
        [DispId(1610743852)]
        double SecLimWebSlendNonCompactYrmY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743852)]
            get;
        }
        
        [DispId(1610743853)]
        double SecLimWebSlendCompactYpmY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743853)]
            get;
        }
        
        [DispId(1610743854)]
        double SecLimWebSlendNonCompactYrmZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743854)]
            get;
        }
        
        [DispId(1610743855)]
        double SecLimWebSlendCompactYpmZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743855)]
            get;
        }
        
        /// <summary>
        /// Integer flag instead of bool; read a nonzero value as LRFD, and otherwise treat the
        /// SafetyFactor values as SOLRADEX factors.
        /// </summary>
        [DispId(1610743856)]
        int IsLrfdMethod
        {
            // The getter returns the raw int with default marshalling. A caller that compares it
            // with 1 instead of with zero would misread any other nonzero value the native object
            // returns.
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743856)]
            get;
        }
        
        /// <summary>
        /// Each SafetyFactor property holds a resistance factor or a safety factor depending on
        /// IsLrfdMethod, so the same value is applied differently: with LRFD it multiplies the
        /// nominal strength, while with SOLRADEX the nominal strength is divided by it.
        /// </summary>
        [DispId(1610743857)]
        double SafetyFactorTensFiOmT
        {
            // The five SafetyFactor properties occupy ids 1610743857 to 1610743861 and are
            // returned unchanged. Nothing in their values shows which mode applies, so
            // IsLrfdMethod has to be read with them.
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743857)]
            get;
        }
        
        [DispId(1610743858)]
        double SafetyFactorTensFiOmTu
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743858)]
            get;
        }
        
        [DispId(1610743859)]
        double SafetyFactorCompFiOmC
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743859)]
            get;
        }
        
        [DispId(1610743860)]
        double SafetyFactorFlexFiOmB
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743860)]
            get;
        }
        
        [DispId(1610743861)]
        double SafetyFactorShearFiOmV
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743861)]
            get;
        }
        
        /// <summary>
        /// EffAreaAe at position 54 (1610743808 + 54 = 1610743862) opens the last block of doubles,
        /// which runs to position 65.
        /// </summary>
        [DispId(1610743862)]
        double EffAreaAe
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743862)]
            get;
        }
        
        /// <summary>
        /// ElastCritBuckStressFe, FlexBuckStressFcr and StrengthAxCompPn each come as a Y, Z, X
        /// triple in that order, at ids 1610743863 to 1610743865, 1610743866 to 1610743868 and
        /// 1610743871 to 1610743873. The FlexBuckStressFcrvY and FlexBuckStressFcrvZ pair between
        /// them has no X member.
        /// </summary>
        [DispId(1610743863)]
        double ElastCritBuckStressFeY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743863)]
            get;
        }
        
        [DispId(1610743864)]
        double ElastCritBuckStressFeZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743864)]
            get;
        }
        
        [DispId(1610743865)]
        double ElastCritBuckStressFeX
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743865)]
            get;
        }
        
        [DispId(1610743866)]
        double FlexBuckStressFcrY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743866)]
            get;
        }
        
        [DispId(1610743867)]
        double FlexBuckStressFcrZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743867)]
            get;
        }
        
        [DispId(1610743868)]
        double FlexBuckStressFcrX
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743868)]
            get;
        }
        
        [DispId(1610743869)]
        double FlexBuckStressFcrvY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743869)]
            get;
        }
        
        [DispId(1610743870)]
        double FlexBuckStressFcrvZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743870)]
            get;
        }
        
        [DispId(1610743871)]
        double StrengthAxCompPnY
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743871)]
            get;
        }
        
        [DispId(1610743872)]
        double StrengthAxCompPnZ
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743872)]
            get;
        }
        
        /// <summary>
        /// StrengthAxCompPnX is the last member, id 1610743873 at position 65, which gives 66 slots
        /// after those inherited from IDispatch. A member appended after it would take position 66
        /// and id 1610743874, and it would work only if the native interface declares it in that
        /// same place.
        /// </summary>
        [DispId(1610743873)]
        double StrengthAxCompPnX
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.R8)]
            [DispId(1610743873)]
            get;
        }
    }
}

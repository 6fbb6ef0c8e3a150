/*
 * Declares managed COM interop bindings for three reinforcement-data types, an adjoin automaton,
 * its parameter store, a calculation-state holder, a connection object and a
 * deflection/displacement query object. Each comes as a triple: an interface carrying the
 * dispatch-numbered members, an empty interface that inherits it and names the creatable class
 * through CoClass, and a ComImport class whose extern members the runtime forwards to the native
 * server. The connection is the hub among these types, since it hands out the adjoin parameter
 * store and the adjoin automaton declared here. No managed logic runs in these types; apart from
 * marshalling, all state and all checks on input live in the COM server.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    /// <summary>
    /// Coclass interface: because of the CoClass attribute, C# accepts new
    /// RConcr_PN84_ReinforceData(), which creates RConcr_PN84_ReinforceDataClass and returns it
    /// typed as this interface. It adds no members.
    /// </summary>
    [Guid("B3DCA36E-DBD7-11D4-B89F-0050DA76755E")]
    [ComImport]
    [CoClass(typeof(RConcr_PN84_ReinforceDataClass))]
    public interface RConcr_PN84_ReinforceData : IRConcr_PN84_ReinforceData
    {
    }

    /// <summary>
    /// The runtime maps the members of a ComImport interface to native slots in declaration order,
    /// so reordering, removing or inserting a method sends calls to the wrong native function.
    /// Without PreserveSig, a failing HRESULT from any member is raised as an exception rather than
    /// returned.
    /// </summary>
    [Guid("B3DCA36E-DBD7-11D4-B89F-0050DA76755E")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [CoClass(typeof(RConcr_PN84_ReinforceDataClass))]
    public interface IRConcr_PN84_ReinforceData
    {
        /// <summary>
        /// The direction type comes back as the return value and the three components come back
        /// through out parameters, so the caller needs no initial values for them.
        /// </summary>
        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IRConcrReinforceDirection GetMainDirection(
            [Out] out double _x, 
            [Out] out double _y, 
            [Out] out double _z);

        /// <summary>
        /// Takes the same four values that GetMainDirection yields, so one call's results can be
        /// passed straight to the other; whether a given combination, such as all-zero components,
        /// is accepted is decided natively.
        /// </summary>
        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMainDirection(
            [In] IRConcrReinforceDirection dir_type, 
            [In] double _x, 
            [In] double _y, 
            [In] double _z);
    }

    /// <summary>
    /// Creating this class with new calls CoCreateInstance with its Guid, so the server must be
    /// registered or construction throws a COMException. ClassInterfaceType.None generates no class
    /// interface of its own, so callers work through the implemented interfaces.
    /// </summary>
    [ComImport]
    [Guid("B3DCA36E-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("KernelOM._IRConcr_PN84_ReinforceDataEvents\0")]
    public class RConcr_PN84_ReinforceDataClass : IRConcr_PN84_ReinforceData, RConcr_PN84_ReinforceData
    {
        /// <summary>
        /// An extern InternalCall member has no managed body; the runtime routes the call to the
        /// native object. The DispId repeats the interface's so late-bound and early-bound calls
        /// reach the same member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(
            out double _x, 
            out double _y, 
            out double _z);

        /// <summary>
        /// By-value parameters are In by default, so these [In] markers only make the direction
        /// explicit.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection(
            [In] IRConcrReinforceDirection dir_type, 
            [In] double _x, 
            [In] double _y, 
            [In] double _z);
    }

    /// <summary>
    /// Same members, DispIds and order as the PN84 interface but a separate COM type with its own
    /// Guid; casting an object from one to the other performs a QueryInterface that succeeds only
    /// if the server implements both.
    /// </summary>
    [Guid("B3DCA36F-DBD7-11D4-B89F-0050DA76755E")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [CoClass(typeof(RConcr_PN99_ReinforceDataClass))]
    public interface IRConcr_PN99_ReinforceData
    {
        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IRConcrReinforceDirection GetMainDirection(
            [Out] out double _x, 
            [Out] out double _y, 
            [Out] out double _z);

        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMainDirection(
            [In] IRConcrReinforceDirection dir_type, 
            [In] double _x, 
            [In] double _y, 
            [In] double _z);
    }

    /// <summary>
    /// Coclass interface for PN99; new on it creates RConcr_PN99_ReinforceDataClass through the
    /// CoClass link.
    /// </summary>
    [Guid("B3DCA36F-DBD7-11D4-B89F-0050DA76755E")]
    [ComImport]
    [CoClass(typeof(RConcr_PN99_ReinforceDataClass))]
    public interface RConcr_PN99_ReinforceData : IRConcr_PN99_ReinforceData
    {
    }

    [ComImport]
    [Guid("B3DCA36F-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("KernelOM._IRConcr_PN99_ReinforceDataEvents\0")]
    public class RConcr_PN99_ReinforceDataClass : IRConcr_PN99_ReinforceData, RConcr_PN99_ReinforceData
    {
        /// <summary>
        /// C# binds each extern here to the interface member with the same name and signature, so a
        /// signature changed on only one side stops the class from compiling.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(
            out double _x, 
            out double _y, 
            out double _z);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection(
            [In] IRConcrReinforceDirection dir_type, 
            [In] double _x, 
            [In] double _y, 
            [In] double _z);
    }

    /// <summary>
    /// Coclass interface for the SNIP variant, creatable with new through
    /// RConcr_SNIP_ReinforceDataClass.
    /// </summary>
    [Guid("1C7436B4-943E-4077-9267-AFCF7791CEDF")]
    [ComImport]
    [CoClass(typeof(RConcr_SNIP_ReinforceDataClass))]
    public interface RConcr_SNIP_ReinforceData : IRConcr_SNIP_ReinforceData
    {
    }

    /// <summary>
    /// A third member-for-member copy of the reinforcement interface; none of the three inherits a
    /// common interface, so code handling all of them has to treat each type separately.
    /// </summary>
    [Guid("1C7436B4-943E-4077-9267-AFCF7791CEDF")]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [ComImport]
    [CoClass(typeof(RConcr_SNIP_ReinforceDataClass))]
    public interface IRConcr_SNIP_ReinforceData
    {
        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IRConcrReinforceDirection GetMainDirection(
            [Out] out double _x, 
            [Out] out double _y, 
            [Out] out double _z);

        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMainDirection(
            [In] IRConcrReinforceDirection dir_type, 
            [In] double _x, 
            [In] double _y, 
            [In] double _z);
    }

    /// <summary>
    /// Same wrapper pattern as the other two reinforcement classes; its attribute order differs,
    /// which has no effect.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("1C7436B4-943E-4077-9267-AFCF7791CEDF")]
    [ComSourceInterfaces("KernelOM._IRConcr_SNIP_ReinforceDataEvents\0")]
    public class RConcr_SNIP_ReinforceDataClass : IRConcr_SNIP_ReinforceData, RConcr_SNIP_ReinforceData
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(
            out double _x, 
            out double _y, 
            out double _z);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection(
            [In] IRConcrReinforceDirection dir_type, 
            [In] double _x, 
            [In] double _y, 
            [In] double _z);
    }

    /// <summary>
    /// Coclass interface for the adjoin automaton; new on it goes through RDimAdjoinAutomatClass.
    /// </summary>
    [Guid("A17AC37C-E020-4E45-B748-2A353FA692DF")]
    [CoClass(typeof(RDimAdjoinAutomatClass))]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public interface RDimAdjoinAutomat : IRDimAdjoinAutomat
    {
    }

    /// <summary>
    /// DispIds jump between Select and the tree getters, which is allowed, since each is matched by
    /// value; the vtable slots still follow declaration order.
    /// </summary>
    [Guid("A17AC37C-E020-4E45-B748-2A353FA692DF")]
    [CoClass(typeof(RDimAdjoinAutomatClass))]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [ComImport]
    public interface IRDimAdjoinAutomat
    {
        /// <summary>
        /// The member number is a plain int with no managed range check, so any value, including
        /// zero or a negative one, reaches the server unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        void Select(
            [In] IRDimMembDefBucklingDataType Type, 
            [In] int membNo);

        /// <summary>
        /// The returned pointer is wrapped as an interface, and a null native pointer arrives as
        /// null, so callers should check it. GetTree_B has the same shape and differs only in its
        /// DispId and slot.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743822)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimAdjoinBranch GetTree_A([In] int BranchNo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimAdjoinBranch GetTree_B([In] int BranchNo);
    }

    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("A17AC37C-E020-4E45-B748-2A353FA692DF")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("KernelOM._IRDimAdjoinAutomatEvents\0")]
    public class RDimAdjoinAutomatClass : IRDimAdjoinAutomat, RDimAdjoinAutomat
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern void Select(
            [In] IRDimMembDefBucklingDataType Type, 
            [In] int membNo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743822)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimAdjoinBranch GetTree_A([In] int BranchNo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimAdjoinBranch GetTree_B([In] int BranchNo);
    }

    [Guid("53350672-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimAdjoinParamsClass))]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public interface RDimAdjoinParams : IRDimAdjoinParams
    {
    }

    /// <summary>
    /// Most members take an IRDimAdjoinMembNo first, and each Get has a Set with the same key, so
    /// paired calls must use the same key value.
    /// </summary>
    [Guid("53350672-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimAdjoinParamsClass))]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [ComImport]
    public interface IRDimAdjoinParams
    {
        /// <summary>
        /// Unlike the other members, Clear takes no key.
        /// </summary>
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Clear();

        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetMemberUserNo([In] IRDimAdjoinMembNo no);

        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMemberUserNo(
            [In] IRDimAdjoinMembNo no, 
            [In] int usr_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        void SetMomLenByMembList(
            [In] IRDimAdjoinMembNo no, 
            [In][MarshalAs(UnmanagedType.Interface)] RDimStream @in);

        /// <summary>
        /// Moment of inertia and length pass as raw doubles; no unit conversion happens on this
        /// side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        double GetMomentOfInertia([In] IRDimAdjoinMembNo no);

        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMomentOfInertia(
            [In] IRDimAdjoinMembNo no, 
            [In] double val);

        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double GetLength([In] IRDimAdjoinMembNo no);

        [DispId(1610743815)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetLength(
            [In] IRDimAdjoinMembNo no, 
            [In] double val);

        /// <summary>
        /// GetMemberPosition returns the same type that SetMemberPosition takes, so a read value
        /// can be written back unchanged; the support-condition pair works the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        IRDimAdjoinMembPos GetMemberPosition([In] IRDimAdjoinMembNo no);

        [DispId(1610743817)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMemberPosition(
            [In] IRDimAdjoinMembNo no, 
            [In] IRDimAdjoinMembPos pos);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        IRDimAdjoinMembSuppCond GetMemberSuppCond([In] IRDimAdjoinMembNo no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        void SetMemberSuppCond(
            [In] IRDimAdjoinMembNo no, 
            [In] IRDimAdjoinMembSuppCond suppcond);

        /// <summary>
        /// Yields two values together: the coordinate in ret and an int in isRel.
        /// SetMainMembEqMInertiaCoord takes the same pair, so reading and writing keep the value
        /// and its flag together.
        /// </summary>
        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetMainMembEqMInertiaCoord(
            [Out] out double ret, 
            [Out] out int isRel);

        [DispId(1610743825)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetMainMembEqMInertiaCoord(
            [In] double val, 
            [In] int isRel);

        /// <summary>
        /// Counterpart pair for the adjoining member, with the same (double, int) shape but its own
        /// DispIds.
        /// </summary>
        [DispId(1610743830)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetAdjoinMembEqMInertiaCoord(
            [Out] out double ret, 
            [Out] out int isRel);

        [DispId(1610743831)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetAdjoinMembEqMInertiaCoord(
            [In] double val, 
            [In] int isRel);

        /// <summary>
        /// The argument is passed as an IDispatch pointer; passing null sends a null pointer.
        /// </summary>
        [DispId(1610743838)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Edit([In][MarshalAs(UnmanagedType.IDispatch)] object @in);
    }

    /// <summary>
    /// The same RDimAdjoinParams interface is also returned by a connection's GetAdjoinParams, so
    /// code can hold the store either way.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("53350672-036F-11D6-88CD-0050DA7675E2")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("KernelOM._IRDimAdjoinParamsEvents\0")]
    public class RDimAdjoinParamsClass : IRDimAdjoinParams, RDimAdjoinParams
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern void Clear();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern int GetMemberUserNo([In] IRDimAdjoinMembNo no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        public virtual extern void SetMemberUserNo(
            [In] IRDimAdjoinMembNo no, 
            [In] int usr_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern void SetMomLenByMembList(
            [In] IRDimAdjoinMembNo no, 
            [In][MarshalAs(UnmanagedType.Interface)] RDimStream @in);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern double GetMomentOfInertia([In] IRDimAdjoinMembNo no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern void SetMomentOfInertia(
            [In] IRDimAdjoinMembNo no, 
            [In] double val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern double GetLength([In] IRDimAdjoinMembNo no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void SetLength(
            [In] IRDimAdjoinMembNo no, 
            [In] double val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        public virtual extern IRDimAdjoinMembPos GetMemberPosition([In] IRDimAdjoinMembNo no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern void SetMemberPosition(
            [In] IRDimAdjoinMembNo no, 
            [In] IRDimAdjoinMembPos pos);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        public virtual extern IRDimAdjoinMembSuppCond GetMemberSuppCond([In] IRDimAdjoinMembNo no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        public virtual extern void SetMemberSuppCond(
            [In] IRDimAdjoinMembNo no, 
            [In] IRDimAdjoinMembSuppCond suppcond);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void GetMainMembEqMInertiaCoord(
            out double ret, 
            out int isRel);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743825)]
        public virtual extern void SetMainMembEqMInertiaCoord(
            [In] double val, 
            [In] int isRel);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743830)]
        public virtual extern void GetAdjoinMembEqMInertiaCoord(
            out double ret, 
            out int isRel);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743831)]
        public virtual extern void SetAdjoinMembEqMInertiaCoord(
            [In] double val, 
            [In] int isRel);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743838)]
        public virtual extern void Edit([In][MarshalAs(UnmanagedType.IDispatch)] object @in);
    }

    [Guid("53350658-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimCalcStateClass))]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public interface RDimCalcState : IRDimCalcState
    {
    }

    /// <summary>
    /// Keeps int flags keyed by IRDimCalcStateFlagType and double parameters keyed by
    /// IRDimCalcStateValueType, plus client data moved through an RDimStream.
    /// </summary>
    [Guid("53350658-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimCalcStateClass))]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [ComImport]
    public interface IRDimCalcState
    {
        /// <summary>
        /// The flag travels as an int, not a bool, so no boolean marshalling applies and the value
        /// passes the marshaller unchanged; IsFlagSet likewise returns a raw int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        void SetFlag(
            [In] IRDimCalcStateFlagType _type, 
            [In] int val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        int IsFlagSet([In] IRDimCalcStateFlagType _type);

        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetParamValue(
            [In] IRDimCalcStateValueType _type, 
            [In] double val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        double GetParamValue([In] IRDimCalcStateValueType _type);
        
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void WriteClientData([In][MarshalAs(UnmanagedType.Interface)] RDimStream val);
        
        /// <summary>
        /// Both client-data methods take the stream as an [In] interface pointer and return
        /// nothing, so ReadClientData can deliver data only through the stream object the caller
        /// supplies as ret.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        void ReadClientData([In][MarshalAs(UnmanagedType.Interface)] RDimStream ret);
    }

    [ComImport]
    [Guid("53350658-036F-11D6-88CD-0050DA7675E2")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("KernelOM._IRDimCalcStateEvents\0")]
    public class RDimCalcStateClass : IRDimCalcState, RDimCalcState
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern void SetFlag(
            [In] IRDimCalcStateFlagType _type, 
            [In] int val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern int IsFlagSet([In] IRDimCalcStateFlagType _type);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern void SetParamValue(
            [In] IRDimCalcStateValueType _type, 
            [In] double val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern double GetParamValue([In] IRDimCalcStateValueType _type);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void WriteClientData([In][MarshalAs(UnmanagedType.Interface)] RDimStream val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void ReadClientData([In][MarshalAs(UnmanagedType.Interface)] RDimStream ret);
    }

    [Guid("53350652-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimConnectionClass))]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public interface RDimConnection : IRDimConnection
    {
    }

    /// <summary>
    /// GetAdjoinParams and GetAdjoinAutomat return the RDimAdjoinParams and RDimAdjoinAutomat
    /// declared in this namespace; the remaining getters return further service objects as
    /// interface pointers.
    /// </summary>
    [Guid("53350652-036F-11D6-88CD-0050DA7675E2")]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [CoClass(typeof(RDimConnectionClass))]
    [ComImport]
    public interface IRDimConnection
    {
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimMembSrv GetMembSrv();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimUnits GetUnits();

        /// <summary>
        /// Attribute order here differs from the neighbouring members without effect; the result is
        /// still marshalled as an interface pointer.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        RDimStream GetStream();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimInternalPoints GetInternalPoints();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimAdjoinParams GetAdjoinParams();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimAdjoinAutomat GetAdjoinAutomat();

        /// <summary>
        /// The result is marshalled only as IDispatch, so callers get an untyped object and must
        /// cast it to a known interface or use dynamic; a cast to an interface the object lacks
        /// throws InvalidCastException.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetKernel();

        /// <summary>
        /// The payload goes as an IDispatch pointer next to the message value; null sends a null
        /// pointer, and whether that is accepted is up to the server.
        /// </summary>
        [DispId(1610743817)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SendMessage(
            [In] IRDimConnectionMsg msg, 
            [In][MarshalAs(UnmanagedType.IDispatch)] object dat);

        [DispId(1610743818)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RDimGrpProfs GetGrpProfs();
    }

    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("53350652-036F-11D6-88CD-0050DA7675E2")]
    [ComSourceInterfaces("KernelOM._IRDimConnectionEvents\0")]
    public class RDimConnectionClass : IRDimConnection, RDimConnection
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimMembSrv GetMembSrv();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimUnits GetUnits();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimStream GetStream();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimInternalPoints GetInternalPoints();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimAdjoinParams GetAdjoinParams();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimAdjoinAutomat GetAdjoinAutomat();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetKernel();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern void SendMessage(
            [In] IRDimConnectionMsg msg, 
            [In][MarshalAs(UnmanagedType.IDispatch)] object dat);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RDimGrpProfs GetGrpProfs();
    }

    /// <summary>
    /// Coclass interface for the deflection/displacement object, created through RDimDeflDispClass.
    /// </summary>
    [Guid("53350654-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimDeflDispClass))]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public interface RDimDeflDisp : IRDimDeflDisp
    {
    }

    /// <summary>
    /// Most queries are keyed by case_no, and the combination-related ones add a component index;
    /// Value and Regulations are keyed by selector types instead of case numbers.
    /// </summary>
    [Guid("53350654-036F-11D6-88CD-0050DA7675E2")]
    [CoClass(typeof(RDimDeflDispClass))]
    [TypeLibType(TypeLibTypeFlags.FLicensed)]
    [ComImport]
    public interface IRDimDeflDisp
    {
        /// <summary>
        /// Init returns nothing, so a failure shows up only as an exception raised from its
        /// HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        void Init(
            [In] IRDimDeflDispInitType Type, 
            [In] int val);

        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int CaseUserNo([In] int case_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        IRDimDeflDispCaseType CaseType([In] int case_no);

        /// <summary>
        /// The BSTR result is converted to a managed string and freed by the marshaller; comp_index
        /// and with_def are plain ints passed unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CaseName(
            [In] int case_no, 
            [In] int comp_index, 
            [In] int with_def);

        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IRDimDeflDispSimpleCaseNature CaseNature([In] int case_no);

        [DispId(1610743815)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int CaseClass([In] int case_no);

        [DispId(1610743816)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int CodeCombCompNum([In] int case_no);

        [DispId(1610743817)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int CombCompNum(
            [In] int case_no, 
            [In] int comp_index);

        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double Value([In] IRDimDeflDispType Type);

        /// <summary>
        /// One index yields two results, case_no and cv, both written through out parameters.
        /// </summary>
        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CombCompParam(
            [In] int index, 
            [Out] out int case_no, 
            [Out] out double cv);

        /// <summary>
        /// ret is passed by reference both ways: the caller must assign it before the call, and
        /// afterwards it holds whatever the server wrote. The unmarked case_no and comp_index are
        /// In by default.
        /// </summary>
        [DispId(1610743825)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CodeCombType(
            int case_no, 
            int comp_index, 
            [In][Out] ref IRDimDeflDispCodeCombType ret);

        /// <summary>
        /// Same in/out pattern on a double: the value in ret is sent and then replaced by what
        /// comes back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743826)]
        void Regulations(
            IRDimDeflDispSimpleCaseNature Nature, 
            IRDimDeflDispRegulationsCoeff reg_coeff,
            [In][Out] ref double ret);
    }

    [ComImport]
    [Guid("53350654-036F-11D6-88CD-0050DA7675E2")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("KernelOM._IRDimDeflDispEvents\0")]
    public class RDimDeflDispClass : IRDimDeflDisp, RDimDeflDisp
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern void Init(
            [In] IRDimDeflDispInitType Type, 
            [In] int val);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern int CaseUserNo([In] int case_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern IRDimDeflDispCaseType CaseType([In] int case_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CaseName(
            [In] int case_no, 
            [In] int comp_index, 
            [In] int with_def);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern IRDimDeflDispSimpleCaseNature CaseNature([In] int case_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern int CaseClass([In] int case_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        public virtual extern int CodeCombCompNum([In] int case_no);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern int CombCompNum(
            [In] int case_no, 
            [In] int comp_index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern double Value([In] IRDimDeflDispType Type);

        /// <summary>
        /// The class drops [Out] here; an out parameter already implies that direction, so
        /// marshalling matches the interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void CombCompParam(
            [In] int index, 
            out int case_no, 
            out double cv);

        /// <summary>
        /// Dropping [In][Out] from ret changes nothing, since a ref parameter already marshals both
        /// ways.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743825)]
        public virtual extern void CodeCombType(
            int case_no, 
            int comp_index, 
            ref IRDimDeflDispCodeCombType ret);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743826)]
        public virtual extern void Regulations(
            IRDimDeflDispSimpleCaseNature Nature, 
            IRDimDeflDispRegulationsCoeff reg_coeff, 
            ref double ret);
    }
}

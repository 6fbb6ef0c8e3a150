/*
 * Declares a read-only COM interface that the .NET runtime binds to an external object by its
 * interface GUID, so managed code can read 72 values from that object. A caller casts the object's
 * runtime-callable wrapper to this type, and each getter then forwards straight through COM
 * interop with no managed body. Values come back as double, short or bool and pass through
 * unchanged. No state is kept on the managed side and nothing here imposes an order on the calls,
 * but the declaration order and the dispatch ids must keep matching the COM type.
 */
namespace RobotOM
{
    /// <summary>
    /// ComImport means the runtime supplies no implementation. An instance only exists by casting a
    /// COM object's wrapper to this type, which makes the runtime query that object for the GUID
    /// below. A cast to an object that does not expose the interface throws InvalidCastException,
    /// and the "as" operator yields null instead.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("6C03125E-AD17-4422-94CE-EF735CF7A13D")]
    [System.Runtime.InteropServices.TypeLibType((System.Int16)0x1040)]
    public interface IRDimCodeResCB71
    {
        /// <summary>
        /// Dispatch ids are written in hex and rise by one per member in declaration order.
        /// 0x60020000 is 1610743808, which is below int.MaxValue, so the unchecked cast changes
        /// nothing for any id here; it would only matter for ids of 0x80000000 or more.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020000))]
        bool BadWidthBfUnderFire
        {
            // InternalCall leaves the getter without a managed body, and the runtime routes the
            // call through the wrapper to the COM object. Because PreserveSig is not applied, a
            // failing HRESULT is thrown as an exception rather than returned, so any property read
            // can throw.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020000))]
            get;
        }
        /// <summary>
        /// IsBuckY returns a 16-bit short, not a bool. Its range is -32768 to 32767 and no enum
        /// limits which codes can appear, so compare the raw number instead of treating any
        /// non-zero value as one state.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020001))]
        short IsBuckY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020001))]
            get;
        }
        /// <summary>
        /// IsBuckZ has the same short type and takes id 0x60020002, making it the third member, one
        /// slot after IsBuckY.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020002))]
        short IsBuckZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020002))]
            get;
        }
        /// <summary>
        /// From here to the end most members return double. The interface applies no units, scaling
        /// or rounding, so each number reaches the caller exactly as the COM object supplies it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020003))]
        double StrsShearY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020003))]
            get;
        }
        /// <summary>
        /// StrsShearZ follows StrsShearY with consecutive ids 0x60020003 and 0x60020004. Several
        /// later Y and Z pairs sit next to each other in the same way, and each member of a pair is
        /// its own COM call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020004))]
        double StrsShearZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020004))]
            get;
        }
        /// <summary>
        /// EfficiencyRatio is the sixth member, id 0x60020005. Like every member of this interface
        /// it has only a getter, so there is no way to write a value back through it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020005))]
        double EfficiencyRatio
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020005))]
            get;
        }
        /// <summary>
        /// Nothing is cached on the managed side: every read of StrsFinal, or of any other
        /// property, is a separate call across the COM boundary. Code that needs a value several
        /// times can hold it in a local.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020006))]
        double StrsFinal
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020006))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020007))]
        double StrsBend
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020007))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020008))]
        double StrsTens
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020008))]
            get;
        }
        /// <summary>
        /// StrsUprEdgeMY takes 0x60020009, the tenth member, which is the last id before the hex
        /// digits move past 9.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020009))]
        double StrsUprEdgeMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020009))]
            get;
        }
        /// <summary>
        /// Hex counting matters here. After 0x60020009 the next member takes 0x6002000A, not
        /// 0x60020010, so counting ids in decimal would collide with LatBuckStrsCrit further down.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000A))]
        double StrsRgtEdgeMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000A))]
            get;
        }
        /// <summary>
        /// StrsLowEdgeMY is 0x6002000B and StrsLftEdgeMZ is 0x6002000C, so the four members ending
        /// in MY or MZ fill ids 09 through 0C without a gap.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000B))]
        double StrsLowEdgeMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000B))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000C))]
        double StrsLftEdgeMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000C))]
            get;
        }
        /// <summary>
        /// StrsBendInCompEdgeMY and StrsBendInCompEdgeMZ take 0x6002000D and 0x6002000E. Swapping
        /// their order in source would swap their vtable slots, and each getter would then return
        /// the other's value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000D))]
        double StrsBendInCompEdgeMY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000D))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000E))]
        double StrsBendInCompEdgeMZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000E))]
            get;
        }
        /// <summary>
        /// StrsComp is 0x6002000F, the sixteenth member and the last id whose second-to-last hex
        /// digit is 0.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000F))]
        double StrsComp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002000F))]
            get;
        }
        /// <summary>
        /// LatBuckStrsCrit takes 0x60020010, the seventeenth member. Here the hex ids roll over
        /// from 0F to 10.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020010))]
        double LatBuckStrsCrit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020010))]
            get;
        }
        /// <summary>
        /// StrsBendInCurveBeam is 0x60020011, and the double returned is whatever the COM object
        /// reports for it; this interface adds no check on its value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020011))]
        double StrsBendInCurveBeam
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020011))]
            get;
        }
        /// <summary>
        /// BuckLengthLFY begins a run of doubles whose names start with Buck, ids 0x60020012 to
        /// 0x60020019. Their names are kept exactly as written.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020012))]
        double BuckLengthLFY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020012))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020013))]
        double BuckLengthLFZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020013))]
            get;
        }
        /// <summary>
        /// BuckLengthComposBeamLey and BuckLengthComposBeamLez are ids 0x60020014 and 0x60020015,
        /// placed directly after the LFY and LFZ pair.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020014))]
        double BuckLengthComposBeamLey
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020014))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020015))]
        double BuckLengthComposBeamLez
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020015))]
            get;
        }
        /// <summary>
        /// BuckSLendLay and BuckSlendLaz differ in letter case. C# member lookup is case-sensitive,
        /// so managed callers must use each spelling exactly as declared.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020016))]
        double BuckSLendLay
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020016))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020017))]
        double BuckSlendLaz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020017))]
            get;
        }
        /// <summary>
        /// BuckSlendComposBeamLaym is 0x60020018, and BuckSlendComposBeamLazm follows at
        /// 0x60020019.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020018))]
        double BuckSlendComposBeamLaym
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020018))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020019))]
        double BuckSlendComposBeamLazm
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020019))]
            get;
        }
        /// <summary>
        /// LatBuckRelSlendLam takes 0x6002001A, the 27th member, in the first letter-digit id after
        /// 0x60020019.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001A))]
        double LatBuckRelSlendLam
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001A))]
            get;
        }
        /// <summary>
        /// BuckCoefKY, BuckCoefKZ and BuckCoefKMax occupy 0x6002001B to 0x6002001D as three
        /// consecutive double getters.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001B))]
        double BuckCoefKY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001B))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001C))]
        double BuckCoefKZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001C))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001D))]
        double BuckCoefKMax
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001D))]
            get;
        }
        /// <summary>
        /// LatBuckCoefKinst, LatBuckLengthLd and LatBuckLengthCoef take 0x6002001E, 0x6002001F and
        /// 0x60020020. These three ids cross the second rollover, from 1F to 20.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001E))]
        double LatBuckCoefKinst
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001E))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001F))]
        double LatBuckLengthLd
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002001F))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020020))]
        double LatBuckLengthCoef
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020020))]
            get;
        }
        /// <summary>
        /// TimberType breaks the run of doubles with a 16-bit short, id 0x60020021, the 34th
        /// member. The COM method returns 16 bits, and widening it to int or double on the caller's
        /// side loses nothing.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020021))]
        short TimberType
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020021))]
            get;
        }
        /// <summary>
        /// MatAxCompResist starts six consecutive double getters with the Mat prefix, ids
        /// 0x60020022 to 0x60020027.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020022))]
        double MatAxCompResist
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020022))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020023))]
        double MatAxTensResist
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020023))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020024))]
        double MatBendResist
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020024))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020025))]
        double MatShearResist
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020025))]
            get;
        }
        /// <summary>
        /// MatTrCompResist is 0x60020026 and MatTrTensResist is 0x60020027, ending the Mat run.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020026))]
        double MatTrCompResist
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020026))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020027))]
        double MatTrTensResist
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020027))]
            get;
        }
        /// <summary>
        /// CoefDependOnAngle opens five double getters with the CoefDependOn prefix, ids 0x60020028
        /// to 0x6002002C.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020028))]
        double CoefDependOnAngle
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020028))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020029))]
        double CoefDependOnWidth
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020029))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002A))]
        double CoefDependOnHeight
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002A))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002B))]
        double CoefDependOnHumAndComp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002B))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002C))]
        double CoefDependOnHumAndBend
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002C))]
            get;
        }
        /// <summary>
        /// FireProtection returns a short with id 0x6002002D, the 46th member. As with TimberType,
        /// no enum is attached, so its codes reach the caller as raw numbers.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002D))]
        short FireProtection
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002D))]
            get;
        }
        /// <summary>
        /// FireResistance is a double placed between two short members. Its slot, 0x6002002E, has
        /// to stay between them for the vtable layout to hold.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002E))]
        double FireResistance
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002E))]
            get;
        }
        /// <summary>
        /// FireProtectionPosition is the last short in the interface, id 0x6002002F. After it every
        /// member returns double.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002F))]
        short FireProtectionPosition
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002002F))]
            get;
        }
        /// <summary>
        /// FireWidthB and FireWidthH, ids 0x60020030 and 0x60020031, start the long run of doubles
        /// with the Fire prefix. That run continues to the end of the interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020030))]
        double FireWidthB
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020030))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020031))]
        double FireWidthH
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020031))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020032))]
        double FireSecAreaS
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020032))]
            get;
        }
        /// <summary>
        /// FireShearAreaSY and FireShearAreaSZ take 0x60020033 and 0x60020034, one slot after
        /// FireSecAreaS.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020033))]
        double FireShearAreaSY
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020033))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020034))]
        double FireShearAreaSZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020034))]
            get;
        }
        /// <summary>
        /// The four FireEdgeDist members run from 0x60020035 to 0x60020038 in the order right,
        /// left, upper, lower, as their names stand.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020035))]
        double FireRgtEdgeDistVy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020035))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020036))]
        double FireLftEdgeDistVpy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020036))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020037))]
        double FireUprEdgeDistVz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020037))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020038))]
        double FireLowEdgeDistVPZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020038))]
            get;
        }
        /// <summary>
        /// FireInerMomIx, FireInerMomIy and FireInerMomIz fill 0x60020039 to 0x6002003B, followed
        /// by the two FireSeModul members at 0x6002003C and 0x6002003D.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020039))]
        double FireInerMomIx
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020039))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003A))]
        double FireInerMomIy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003A))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003B))]
        double FireInerMomIz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003B))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003C))]
        double FireSeModulWy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003C))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003D))]
        double FireSeModulWZ
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003D))]
            get;
        }
        /// <summary>
        /// FireRedCoefK1h and FireRedCoefK1b take 0x6002003E and 0x6002003F, and FireProtectCoefK2
        /// then crosses to 0x60020040.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003E))]
        double FireRedCoefK1h
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003E))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003F))]
        double FireRedCoefK1b
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x6002003F))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020040))]
        double FireProtectCoefK2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020040))]
            get;
        }
        /// <summary>
        /// FireWidthInMidSpanB starts the last group, ids 0x60020041 to 0x60020047.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020041))]
        double FireWidthInMidSpanB
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020041))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020042))]
        double FireWidthAtMembEndB
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020042))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020043))]
        double FireHightInMidSpanH
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020043))]
            get;
        }
        /// <summary>
        /// Renaming a member here only changes managed source, because the early-bound call still
        /// goes by slot position. Late-bound code resolves names on the COM side, so it does not
        /// follow a rename either.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020044))]
        double FireWidthAtMembEndH
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020044))]
            get;
        }
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020045))]
        double FireSecAreaInMidSpanS
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020045))]
            get;
        }
        /// <summary>
        /// FireInerMomInMidSpanIy is 0x60020046, the second-to-last member.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020046))]
        double FireInerMomInMidSpanIy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020046))]
            get;
        }
        /// <summary>
        /// FireInerMomInMidSpanIz is the last member, id 0x60020047, which is 1610743879, so the
        /// interface holds 0x48 = 72 members. A new member would go after it with 0x60020048, and
        /// only where the COM type declares it in that same position.
        /// </summary>
        [System.Runtime.InteropServices.DispId(unchecked((int)0x60020047))]
        double FireInerMomInMidSpanIz
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(unchecked((int)0x60020047))]
            get;
        }

    }
}

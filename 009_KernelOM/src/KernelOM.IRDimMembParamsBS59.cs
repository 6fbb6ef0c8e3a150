/*
 * Declares a COM interface that the runtime binds, through its Guid and ComImport attributes, to
 * an object living outside managed code. Reading or writing any of its seventeen properties is
 * forwarded as a call into that object, and no state is kept on the managed side. Some properties
 * are typed as other interfaces of this namespace and hand back further COM objects. The others
 * are plain double or Int32 values. Only property accessors are declared, and their order and
 * DispIds form the contract with the COM object.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System; 
namespace KernelOM
{
    //IRDimMembParamsBS59
    [TypeLibType(4160)]
    [Guid("67C95BD2-1E0D-4E0E-BA06-D45250C932CA")]
    [ComImport]
    public interface IRDimMembParamsBS59
    {
        /// <summary>
        /// Getter and setter repeat the property's DispId, so late-bound callers reach both
        /// accessors under one id. The ids in this interface rise by two per property, from
        /// 1610743808 here to 1610743840 on the last one.
        /// </summary>
        [DispId(1610743808)]
        IRDimBuckDiagramBS59 BucklingDiagramY
        {
            // The accessor has no managed body: InternalCall makes the runtime forward it to the
            // COM object, so the returned reference and any error come from that object.
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743808)]
            get;
            // [param: In] marshals the assigned value one way, into the COM object; nothing is
            // copied back to the caller after the set.
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743808)]
            [param: In]
            set;
        }

        /// <summary>
        /// Same shape as BucklingDiagramY with the next DispId. Member order in a ComImport
        /// interface fixes its vtable slots, so moving or inserting a property here shifts every
        /// later slot and sends calls to the wrong accessor.
        /// </summary>
        [DispId(1610743810)]
        IRDimBuckDiagramBS59 BucklingDiagramZ
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)]
            [param: In]
            set;
        }

        /// <summary>
        /// A plain double passed by value; managed code enforces no range, so any limit on the
        /// value is up to the COM object.
        /// </summary>
        [DispId(1610743812)]
        double BuckLengthCoeffY
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743812)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743812)]
            [param: In]
            set;
        }

        [DispId(1610743814)]
        double BuckLengthCoeffZ
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743814)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743814)]
            [param: In]
            set;
        }

        /// <summary>
        /// Returns another COM interface rather than a number, so reading it yields a further
        /// object whose own members hold the setting.
        /// </summary>
        [DispId(1610743816)]
        IRDimLaterBuckTypeBS59 LatBuckType
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)]
            [param: In]
            set;
        }

        /// <summary>
        /// The lower- and upper-flange properties share one diagram interface type but have
        /// separate DispIds, so each flange is read and set on its own.
        /// </summary>
        [DispId(1610743818)]
        IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_LowFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743818)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743818)]
            [param: In]
            set;
        }

        [DispId(1610743820)]
        IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_UppFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743820)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743820)]
            [param: In]
            set;
        }

        /// <summary>
        /// A separate double with its own DispId beside the flange diagram properties; nothing in
        /// this declaration links them, so how the two interact is decided inside the COM object.
        /// </summary>
        [DispId(1610743822)]
        double UserDefLatBuckLengthCoef_LowFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743822)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743822)]
            [param: In]
            set;
        }

        [DispId(1610743824)]
        double UserDefLatBuckLengthCoef_UppFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743824)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743824)]
            [param: In]
            set;
        }

        /// <summary>
        /// Typed as a different diagram interface from the two EqMomentFactor properties that
        /// follow, which both use IRDimEqUniformMomentDiagramBS59.
        /// </summary>
        [DispId(1610743826)]
        IRDimSlendCorrectionDiagramBS59 SlendCorrectionFactor_n
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743826)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743826)]
            [param: In]
            set;
        }

        [DispId(1610743828)]
        IRDimEqUniformMomentDiagramBS59 EqMomentFactor_my
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743828)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743828)]
            [param: In]
            set;
        }

        [DispId(1610743830)]
        IRDimEqUniformMomentDiagramBS59 EqMomentFactor_mz
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743830)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743830)]
            [param: In]
            set;
        }

        [DispId(1610743832)]
        double UserDefSlendCorrectionFactor_n
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743832)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743832)]
            [param: In]
            set;
        }

        [DispId(1610743834)]
        double UserDefEqMomentFactor_my
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743834)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743834)]
            [param: In]
            set;
        }

        [DispId(1610743836)]
        double UserDefEqMomentFactor_mz
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743836)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743836)]
            [param: In]
            set;
        }

        /// <summary>
        /// Renaming a member of a ComImport interface leaves its DispId and slot unchanged but
        /// breaks every managed caller that uses the old name, so names stay as they are.
        /// </summary>
        [DispId(1610743838)]
        double Ae_per_Ag_ratio
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743838)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743838)]
            [param: In]
            set;
        }

        /// <summary>
        /// Declared as Int32 rather than bool, so a full 32-bit integer crosses to and from the COM
        /// object; the declaration itself does not limit it to two values.
        /// </summary>
        [DispId(1610743840)]
        Int32 UnidirectionalBendigPipes
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743840)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743840)]
            [param: In]
            set;
        }
    }

}

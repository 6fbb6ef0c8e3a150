/*
 * Declares a second COM interface, bound by its own Guid and ComImport. Its twenty properties are
 * forwarded to an object outside managed code whenever they are read or written. Most names repeat
 * those of IRDimMembParamsBS59 but return the _2000 interface types, so a value read from one
 * interface's property does not type-check for the same-named property of the other. BuckCurveY,
 * BuckCurveZ, LatBuckMltCoef, UserDefLatBuckMltCoef and Avnet_per_Av_ratio sit among the shared
 * names. As a result, from LatBuckType on, same-named properties carry different DispIds in the
 * two interfaces.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System;
namespace KernelOM
{
    //IRDimMembParamsBS59_2000
    [TypeLibType(4160)]
    [Guid("CA278783-0862-4A53-8EF5-A3AB1F906EFE")]
    [ComImport]
    public interface IRDimMembParamsBS59_2000
    {
        /// <summary>
        /// Each accessor repeats its property's DispId. The ids climb by two, in declaration order,
        /// from 1610743808 here to 1610743846 on HotFinishedPipes.
        /// </summary>
        [DispId(1610743808)]
        IRDimBuckDiagramBS59_2000 BucklingDiagramY
        {
            // No managed body: InternalCall has the runtime forward the read to the COM object,
            // which supplies the returned reference.
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743808)]
            get;
            // [param: In] sends the new value one way, into the COM object, with nothing marshaled
            // back.
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743808)]
            [param: In]
            set;
        }

        [DispId(1610743810)]
        IRDimBuckDiagramBS59_2000 BucklingDiagramZ
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)]
            [param: In]
            set;
        }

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
        /// Buckling-curve properties for each axis, typed IRDimBuckCurveBS59_2000. They take
        /// DispIds 1610743816 and 1610743818, which IRDimMembParamsBS59 gives to LatBuckType and
        /// LatBuckLengthCoef_LowFlan.
        /// </summary>
        [DispId(1610743816)]
        IRDimBuckCurveBS59_2000 BuckCurveY
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)]
            [param: In]
            set;
        }

        [DispId(1610743818)]
        IRDimBuckCurveBS59_2000 BuckCurveZ
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743818)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743818)]
            [param: In]
            set;
        }

        /// <summary>
        /// Same name as in IRDimMembParamsBS59, but the DispId is 1610743820 here and 1610743816
        /// there. Late-bound code that caches ids must therefore look them up per interface.
        /// </summary>
        [DispId(1610743820)]
        IRDimLaterBuckTypeBS59_2000 LatBuckType
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743820)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743820)]
            [param: In]
            set;
        }

        [DispId(1610743822)]
        IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_LowFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743822)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743822)]
            [param: In]
            set;
        }

        [DispId(1610743824)]
        IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_UppFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743824)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743824)]
            [param: In]
            set;
        }

        [DispId(1610743826)]
        double UserDefLatBuckLengthCoef_LowFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743826)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743826)]
            [param: In]
            set;
        }

        [DispId(1610743828)]
        double UserDefLatBuckLengthCoef_UppFlan
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743828)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743828)]
            [param: In]
            set;
        }

        /// <summary>
        /// LatBuckMltCoef and both EqMomentFactor properties return
        /// IRDimCoefOfMomentDistrDiagramBS59_2000, so an object of that type fits any of the three
        /// setters.
        /// </summary>
        [DispId(1610743830)]
        IRDimCoefOfMomentDistrDiagramBS59_2000 LatBuckMltCoef
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743830)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743830)]
            [param: In]
            set;
        }

        /// <summary>
        /// A plain double with its own DispId beside the diagram property above. The declaration
        /// does not link the two, so which one the COM object uses is decided there.
        /// </summary>
        [DispId(1610743832)]
        double UserDefLatBuckMltCoef
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743832)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743832)]
            [param: In]
            set;
        }

        [DispId(1610743834)]
        IRDimCoefOfMomentDistrDiagramBS59_2000 EqMomentFactor_my
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743834)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743834)]
            [param: In]
            set;
        }

        [DispId(1610743836)]
        IRDimCoefOfMomentDistrDiagramBS59_2000 EqMomentFactor_mz
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743836)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743836)]
            [param: In]
            set;
        }

        /// <summary>
        /// Passed by value as double, with no bounds checked on the managed side.
        /// </summary>
        [DispId(1610743838)]
        double UserDefEqMomentFactor_my
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743838)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743838)]
            [param: In]
            set;
        }

        [DispId(1610743840)]
        double UserDefEqMomentFactor_mz
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743840)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743840)]
            [param: In]
            set;
        }

        /// <summary>
        /// Ae_per_Ag_ratio and Avnet_per_Av_ratio are plain doubles; any range limit on them lies
        /// in the COM object, not in this declaration.
        /// </summary>
        [DispId(1610743842)]
        double Ae_per_Ag_ratio
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743842)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743842)]
            [param: In]
            set;
        }

        [DispId(1610743844)]
        double Avnet_per_Av_ratio
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743844)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743844)]
            [param: In]
            set;
        }

        /// <summary>
        /// An Int32, not a bool, at the final DispId 1610743846. Appending members after this one
        /// leaves every earlier vtable slot and DispId unchanged, whereas inserting them anywhere
        /// above shifts all that follow.
        /// </summary>
        [DispId(1610743846)]
        Int32 HotFinishedPipes
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743846)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743846)]
            [param: In]
            set;
        }

    }

}

/*
 * Declares managed COM class wrappers in which every member is an extern InternalCall stub, so
 * each call is forwarded by the runtime to the native object named by the class Guid and no
 * managed body ever runs. Four classes share one typed slot surface: an int param_id picks a slot,
 * and double, int and string each have get, set, clear and check calls. The other classes wrap a
 * column load collection, two calculation engines and several reinforcement-data objects that read
 * and write a main direction as an enum plus x, y, z. Creating any of these classes with new asks
 * COM to create the native object, so that object must be registered on the machine.
 */
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    #pragma warning disable 1591
    
    [ComImport]
    [Guid("B3DCA377-DBD7-11D4-B89F-0050DA76755E")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RBestForceDataClass : IRBestForceData, RBestForceData
    {
        /// <summary>
        /// RBestForceDataClass forwards to the native object behind its Guid. Its DispIds rise by
        /// one per member in declaration order, from 1610743808 here to 1610743820 on
        /// IsValidString, so SetDouble is 1610743809. Late-bound callers depend on these exact
        /// numbers, so moving a method must keep its attribute with it. GetDouble hands the value
        /// back only through _value, and the int result is whatever the native method returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern int GetDouble([In] int param_id, out double _value);
        
        /// <summary>
        /// Takes the same param_id as GetDouble, so a value written here is read back through
        /// GetDouble with that id; the int result comes from the native side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern int SetDouble([In] int param_id, [In] double _value);
        
        /// <summary>
        /// Integer counterpart of GetDouble, with the same DispId step (1610743810) and the same
        /// split between the out value and the int result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        public virtual extern int GetInteger([In] int param_id, out int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern int SetInteger([In] int param_id, [In] int _value);
        
        /// <summary>
        /// The out string is marshaled as a BSTR that the native side allocates; the marshaler
        /// copies it into a managed string and releases the BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern int GetString([In] int param_id, [MarshalAs(UnmanagedType.BStr)] out string _value);
        
        /// <summary>
        /// The managed string is converted to a BSTR for the duration of the call; a null string is
        /// passed as a null BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern int SetString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
        
        /// <summary>
        /// Takes no param_id, so unlike ClearInteger, ClearDouble and ClearString below it cannot
        /// target a single slot.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void Clear();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void ClearInteger([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        public virtual extern void ClearDouble([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern void ClearString([In] int param_id);
        
        /// <summary>
        /// Takes the same pair of arguments as SetDouble, so a candidate value can be checked
        /// against the id it would be stored under; the meaning of the int result is defined by the
        /// native object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        public virtual extern int IsValidDouble([In] int param_id, [In] double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        public virtual extern int IsValidInteger([In] int param_id, [In] int _value);
        
        /// <summary>
        /// String form of the check; the candidate is passed as a BSTR, like in SetString.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743820)]
        public virtual extern int IsValidString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
    }
    
    [ComImport]
    [Guid("B3DCA375-DBD7-11D4-B89F-0050DA76755E")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RBestMemberDataClass : IRBestMemberData, RBestMemberData
    {
        /// <summary>
        /// RBestMemberDataClass repeats RBestForceDataClass member for member with the same DispIds
        /// (1610743808 to 1610743820), so late-bound code written for one shape calls the same
        /// numbers on the other. Only the Guid and the implemented interfaces differ.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern int GetDouble([In] int param_id, out double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern int SetDouble([In] int param_id, [In] double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        public virtual extern int GetInteger([In] int param_id, out int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern int SetInteger([In] int param_id, [In] int _value);
        
        /// <summary>
        /// The out BSTR is copied into a managed string and freed by the marshaler, just as in the
        /// force-data class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern int GetString([In] int param_id, [MarshalAs(UnmanagedType.BStr)] out string _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern int SetString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
        
        /// <summary>
        /// Clears without a param_id; the per-type clears that follow each take one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void Clear();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void ClearInteger([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        public virtual extern void ClearDouble([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern void ClearString([In] int param_id);
        
        /// <summary>
        /// Check calls take the candidate value but return only an int; no value is written back to
        /// the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        public virtual extern int IsValidDouble([In] int param_id, [In] double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        public virtual extern int IsValidInteger([In] int param_id, [In] int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743820)]
        public virtual extern int IsValidString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
    }
    
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B3DCA372-DBD7-11D4-B89F-0050DA76755E")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public partial class RBestParamSetClass : IRBestParamSet, RBestParamSet
    {
        /// <summary>
        /// RBestParamSetClass keeps the same twelve-member slot surface and DispId sequence as the
        /// two classes above; the attributes are listed in a different order, which has no effect
        /// on behavior.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern int GetDouble([In] int param_id, out double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern int SetDouble([In] int param_id, [In] double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        public virtual extern int GetInteger([In] int param_id, out int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern int SetInteger([In] int param_id, [In] int _value);
        
        /// <summary>
        /// Same BSTR handling as the other GetString stubs: the returned text is copied into a
        /// managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern int GetString([In] int param_id, [MarshalAs(UnmanagedType.BStr)] out string _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern int SetString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
        
        /// <summary>
        /// Clear here, ClearInteger, ClearDouble and ClearString below use DispIds 1610743814 to
        /// 1610743817 in that order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void Clear();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void ClearInteger([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        public virtual extern void ClearDouble([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern void ClearString([In] int param_id);
        
        /// <summary>
        /// The three check methods occupy the last DispIds of the block, 1610743818 to 1610743820.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        public virtual extern int IsValidDouble([In] int param_id, [In] double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        public virtual extern int IsValidInteger([In] int param_id, [In] int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743820)]
        public virtual extern int IsValidString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
    }
    
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B3DCA376-DBD7-11D4-B89F-0050DA76755E")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public partial class RBestResultsClass : IRBestResults, RBestResults
    {
        /// <summary>
        /// RBestResultsClass is the fourth class with the same slot surface and DispIds, so one
        /// late-bound helper can drive all four by param_id alone.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743808)]
        public virtual extern int GetDouble([In] int param_id, out double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern int SetDouble([In] int param_id, [In] double _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        public virtual extern int GetInteger([In] int param_id, out int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        public virtual extern int SetInteger([In] int param_id, [In] int _value);
        
        /// <summary>
        /// Returns text through a BSTR out parameter; the int result comes from the native method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern int GetString([In] int param_id, [MarshalAs(UnmanagedType.BStr)] out string _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        public virtual extern int SetString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
        
        /// <summary>
        /// Takes no argument, unlike the per-type clears that follow.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        public virtual extern void Clear();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        public virtual extern void ClearInteger([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743816)]
        public virtual extern void ClearDouble([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743817)]
        public virtual extern void ClearString([In] int param_id);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743818)]
        public virtual extern int IsValidDouble([In] int param_id, [In] double _value);
        
        /// <summary>
        /// Checks an int candidate against param_id and returns only the native int result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        public virtual extern int IsValidInteger([In] int param_id, [In] int _value);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743820)]
        public virtual extern int IsValidString([In] int param_id, [In] [MarshalAs(UnmanagedType.BStr)] string _value);
    }
    
    [ComImport]
    [Guid("635F8359-7FAB-4B49-B759-33DE04F709B3")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RConcrColumnLoadsClass : IRConcrColumnLoads, RConcrColumnLoads, IEnumerable
    {
        /// <summary>
        /// RConcrColumnLoadsClass also implements IEnumerable, so it can be used in foreach. DispId
        /// -4 is the standard COM new-enum id, and the custom marshaler named in the attribute
        /// wraps the returned COM enumerator as an IEnumerator; each step of that enumerator calls
        /// into the native object, and items come back as object and need a cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
        
        /// <summary>
        /// Takes no arguments and returns an RConcrColumnLoad marshaled as an interface pointer, so
        /// any values are set through the returned object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RConcrColumnLoad Add();
        
        /// <summary>
        /// Takes no arguments and returns nothing, so the caller gets no count back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        public virtual extern void RemoveAll();
    }
    
    [ComImport]
    [Guid("A771D7A5-13B5-4743-BA52-7C72491628E1")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RConcrMemberRequiredReinfEngineClass : IRConcrMemberRequiredReinfEngine, RConcrMemberRequiredReinfEngine
    {
        /// <summary>
        /// RConcrMemberRequiredReinfEngineClass exposes only these two calls. Calculate reports its
        /// outcome as a bool and no exception is declared, so a caller has to test the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern bool Calculate();
        
        /// <summary>
        /// Returns a RobotSelection marshaled as an interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection GetCalculatedMembers();
    }
    
    [ComImport]
    [Guid("B3DCA36B-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RConcrReinforceDataClass : IRConcrReinforceData2, RConcrReinforceData
    {
        /// <summary>
        /// RConcrReinforceDataClass implements IRConcrReinforceData2. GetMainDirection returns the
        /// direction type as its result and the vector through three out doubles, and
        /// SetMainDirection takes the same four values in the same order, so a direction read here
        /// can be written back unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        /// <summary>
        /// All four arguments are passed by value; the native object keeps no reference to managed
        /// memory after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
    }
    
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("4FBB5ED0-EF02-4991-9092-905AB45CDB44")]
    public partial class RConcrReinforceDataMainClass : IRConcrReinforceDataMain, RConcrReinforceDataMain
    {
        /// <summary>
        /// RConcrReinforceDataMainClass exposes the same direction pair with the same DispIds
        /// (1610743823 and 1610743824), so code that sets a direction works through either class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        /// <summary>
        /// Takes the direction type first and then x, y and z, mirroring the out order of
        /// GetMainDirection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
    }
    
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("0DB431C1-83A4-4CC3-90ED-072FB7018232")]
    [ComSourceInterfaces("KernelOM._IRConcrSlabRequiredReinfEngineEvents\0\0")]
    public partial class RConcrSlabRequiredReinfEngineClass : IRConcrSlabRequiredReinfEngine, RConcrSlabRequiredReinfEngine, _IRConcrSlabRequiredReinfEngineEvents_Event
    {
        /// <summary>
        /// RConcrSlabRequiredReinfEngineClass also names _IRConcrSlabRequiredReinfEngineEvents as
        /// its event source in ComSourceInterfaces; the attribute string ends in two null
        /// characters because that list is null-separated. Clients subscribe through the
        /// _IRConcrSlabRequiredReinfEngineEvents_Event interface it implements. Calculate returns a
        /// bool, like the member engine.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743809)]
        public virtual extern bool Calculate();
        
        /// <summary>
        /// Returns a RobotSelection as an interface pointer; its DispId (1610743810) matches
        /// GetCalculatedMembers on the member engine.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSelection GetCalculatedPanels();
    }
    
    [ComImport]
    [Guid("866DF7C7-3A43-4EB4-83ED-222D52B6C648")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RConcr_ACI318_ReinforceDataClass : IRConcr_ACI318_ReinforceData, RConcr_ACI318_ReinforceData
    {
        /// <summary>
        /// RConcr_ACI318_ReinforceDataClass keeps the shared direction pair and adds four bar-size
        /// calls. Those use a separate DispId block, 1610809363 to 1610809366, so they do not
        /// collide with 1610743823 and 1610743824.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
        
        /// <summary>
        /// Stores an IRConcr_ACI318_BarDim value against an IRConcrReinforceBarType key; GetBarDim
        /// reads it back with the same key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809363)]
        public virtual extern void SetBarDim([In] IRConcrReinforceBarType _type, [In] IRConcr_ACI318_BarDim _val);
        
        /// <summary>
        /// Returns the stored size for the given bar type as an enum value and returns no separate
        /// status.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        public virtual extern IRConcr_ACI318_BarDim GetBarDim([In] IRConcrReinforceBarType _type);
        
        /// <summary>
        /// Metric counterpart of SetBarDim with its own enum type, keyed by the same
        /// IRConcrReinforceBarType.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        public virtual extern void SetMetricBarDim([In] IRConcrReinforceBarType _type, [In] IRConcr_ACI318_MetricBarDim _val);
        
        /// <summary>
        /// Reads the metric size for one bar type; it uses the DispId right after SetMetricBarDim.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        public virtual extern IRConcr_ACI318_MetricBarDim GetMetricBarDim([In] IRConcrReinforceBarType _bar_type);
    }
    
    [ComImport]
    [Guid("B3DCA370-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RConcr_BAEL_ReinforceDataClass : IRConcr_BAEL_ReinforceData, RConcr_BAEL_ReinforceData
    {
        /// <summary>
        /// RConcr_BAEL_ReinforceDataClass adds nothing beyond the shared direction pair, with the
        /// same DispIds as the other reinforcement-data classes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        /// <summary>
        /// Direction type first, then the three vector components.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
    }
    
    [ComImport]
    [Guid("EBFAFC48-68C0-4582-8A73-EDBD4AE1A9C1")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class RConcr_BS8110_ReinforceDataClass : IRConcr_BS8110_ReinforceData, RConcr_BS8110_ReinforceData
    {
        /// <summary>
        /// RConcr_BS8110_ReinforceDataClass repeats the direction pair and its DispIds unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        /// <summary>
        /// Writes the direction type and vector in the order that GetMainDirection returns them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
    }
    
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B2F7BF51-EC8B-4917-8D98-3866EBFFA7DE")]
    public partial class RConcr_EC2_ReinforceDataClass : IRConcr_EC2_ReinforceData, RConcr_EC2_ReinforceData
    {
        /// <summary>
        /// RConcr_EC2_ReinforceDataClass repeats the same direction pair and its DispIds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        /// <summary>
        /// Same four-argument order as every other SetMainDirection stub.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
    }
    
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("016280BA-15D9-4AF8-991B-E153E15288B8")]
    public partial class RConcr_IS2000_ReinforceDataClass : IRConcr_IS2000_ReinforceData, RConcr_IS2000_ReinforceData
    {
        /// <summary>
        /// RConcr_IS2000_ReinforceDataClass is the last reinforcement-data class; it repeats the
        /// direction getter and setter with the shared DispIds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        public virtual extern IRConcrReinforceDirection GetMainDirection(out double _x, out double _y, out double _z);
        
        /// <summary>
        /// Same argument order and DispId as every other SetMainDirection stub, so generic code can
        /// call it the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        public virtual extern void SetMainDirection([In] IRConcrReinforceDirection dir_type, [In] double _x, [In] double _y, [In] double _z);
    }
    #pragma warning restore 1591
}

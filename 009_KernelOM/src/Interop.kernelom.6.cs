/*
 * Declares managed wrappers for native COM classes. Each class is marked ComImport with a fixed
 * Guid, so constructing one with new asks COM for the class with that CLSID, and every extern
 * method is sent by the runtime to the matching method on the native object. None of the methods
 * has a managed body. Arguments go through interop marshalling: strings as BSTRs and object
 * arguments as interface pointers, and a failing HRESULT from the native side arrives as a managed
 * exception. Most joint classes expose the same SetToRobot and GetFromRobot pair working on an
 * RJointConnectionInfo object, the type RJointConnectionServerClass returns from CreateInfo and
 * GetInfo. That server addresses connections by an int num.
 */
namespace KernelOM
{

    /// <summary>
    /// Wraps a native dimension stream. ClassInterface 0 is ClassInterfaceType.None, so no class
    /// interface is generated and members are reached through IRDimStream or RDimStream.
    /// TypeLibType 2 is the FCanCreate flag, marking the class as creatable.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("53350642-036F-11D6-88CD-0050DA7675E2")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    public class RDimStreamClass : IRDimStream, RDimStream
    {

        /// <summary>
        /// Clear takes no arguments and returns nothing, so any resetting happens inside the native
        /// object. DispIds in this class run consecutively from this value in declaration order,
        /// and each must equal the DispId on the implemented interface, or late-bound calls reach
        /// the wrong member.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743808)]
        public virtual extern void Clear();

        /// <summary>
        /// Size is asked per IRDimStreamType, so one stream reports a separate int for each type
        /// value passed in.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743809)]
        public virtual extern int Size([System.Runtime.InteropServices.In()] IRDimStreamType _type);

        /// <summary>
        /// SeekSet takes the same IRDimStreamType that Size takes, plus an int position, so a
        /// position worked out from Size for one type belongs with that same type here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743810)]
        public virtual extern void SeekSet(
            [System.Runtime.InteropServices.In()] IRDimStreamType _type, 
            [System.Runtime.InteropServices.In()] int pos);

        /// <summary>
        /// Long here is the 32-bit COM long, which is why the parameter is a C# int. A C# long must
        /// be narrowed before the call, and values outside the int range cannot be written through
        /// this method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void WriteLong([System.Runtime.InteropServices.In()] int val);

        /// <summary>
        /// ReadLong has no argument, so its result depends on state held by the native object
        /// rather than on anything passed in; SeekSet is the only call in this class that takes a
        /// position. The result is the same 32-bit int that WriteLong accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern int ReadLong();

        /// <summary>
        /// WriteDouble passes a 64-bit double by value; marshalling only copies the number, with no
        /// conversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743813)]
        public virtual extern void WriteDouble([System.Runtime.InteropServices.In()] double val);

        /// <summary>
        /// ReadDouble, like ReadLong, takes nothing, so the caller alone decides that the value
        /// read is a double. The shown code makes no check against what was written.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
        public virtual extern double ReadDouble();

        /// <summary>
        /// The string is marshalled as a BSTR, a length-prefixed COM string, so embedded null
        /// characters are kept. A null C# string is passed as a null BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743815)]
        public virtual extern void WriteText(
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string val);

        /// <summary>
        /// The returned BSTR is converted to a managed string and freed by the marshaller, so
        /// callers get an ordinary string and hold no native memory. A null BSTR comes back as
        /// null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string ReadText();
    }

    /// <summary>
    /// Wraps a native units object. Every method except Refresh takes an IRDimUnitType and answers
    /// for that one type. Refresh takes only an int and returns nothing.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("5335065B-036F-11D6-88CD-0050DA7675E2")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RDimUnitsClass : IRDimUnits, RDimUnits
    {

        /// <summary>
        /// AreRobotUnits is an int rather than a bool, so the choice crosses as a raw 32-bit
        /// number. DispIds in this class are small integers, unlike the large consecutive values in
        /// RDimStreamClass.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern void Refresh([System.Runtime.InteropServices.In()] int AreRobotUnits);

        /// <summary>
        /// ReadToUserCoef returns one double per unit type. Its DispId is 3 and the next members
        /// use 4 and 5, so DispIds here cannot be computed from a member's position in the class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern double ReadToUserCoef([System.Runtime.InteropServices.In()] IRDimUnitType Type);

        /// <summary>
        /// ReadUserName returns a BSTR that the marshaller converts to a managed string, one name
        /// per IRDimUnitType passed in.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string ReadUserName([System.Runtime.InteropServices.In()] IRDimUnitType Type);

        /// <summary>
        /// format is spelled in lower case and must be called that way from C#, because C# names
        /// are case-sensitive and this member implements the interface member with the same
        /// spelling. It combines a unit type and a double into one returned string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string format(
            [System.Runtime.InteropServices.In()] IRDimUnitType Type, 
            [System.Runtime.InteropServices.In()] double val);
    }

    /// <summary>
    /// Joint wrapper exposing only the SetToRobot and GetFromRobot pair. Unlike RDimStreamClass, it
    /// carries no TypeLibType attribute.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("A8597009-4DAB-435B-9C7E-075333C905EB")]
    public class RJointBeamColumnClass : IRJointBeamColumn, RJointBeamColumn
    {

        /// <summary>
        /// info is passed as a COM interface pointer and marked In, so the caller's reference is
        /// not replaced. The native side works on the RJointConnectionInfo object the caller
        /// supplies.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetFromRobot returns void and takes info as an in-only pointer, so any data it yields
        /// can only arrive through the info object passed in, such as one returned by
        /// RJointConnectionServerClass.CreateInfo or GetInfo.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Same shape as RJointBeamColumnClass, but with its own Guid, so new creates a different
    /// native class.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("FE99975D-B47C-4191-9C77-057EF9A2F315")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    public class RJointBeamGirderClass : IRJointBeamGirder, RJointBeamGirder
    {

        /// <summary>
        /// The DispIds 1610743811 and 1610743812 for this pair are identical in every class in this
        /// file that declares SetToRobot and GetFromRobot. A late-bound caller can therefore use
        /// one DispId per method across all of them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// As with SetToRobot, the argument is an interface pointer, and passing null sends a null
        /// interface pointer to the native method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Enum with implicit values taken from declaration order. Code that stores or exchanges it
    /// sees only these integers, not the member names.
    /// </summary>
    public enum RJointCoeffPunchingMethodType
    {
        /// <summary>
        /// Value 0, as the first member; reordering the members would change it.
        /// </summary>
        I_JCPMT_LESCOURAC_METHOD,
        /// <summary>
        /// Value 1, as the second member. The trailing comma is allowed by C# and adds no member.
        /// </summary>
        I_JCPMT_BAEL_METHOD,
    }

    /// <summary>
    /// Wraps a column bracket whose only member here is Exist.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("AF5578D4-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    public class RJointColumnBracketClass : IRJointColumnBracket, RJointColumnBracket
    {

        /// <summary>
        /// Exist here returns bool, so the result can be tested directly. This differs from the
        /// int-returning Exist on RJointConnectionServerClass, whose result must be compared as a
        /// number.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
        public virtual extern bool Exist();
    }

    /// <summary>
    /// Joint wrapper for a concrete column, with the shared SetToRobot and GetFromRobot pair.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578E0-F904-11D4-B8BC-0050DA76755E")]
    public class RJointConcreteColumnClass : IRJointConcreteColumn, RJointConcreteColumn
    {

        /// <summary>
        /// SetToRobot returns nothing. A native failure raises an exception at this call rather
        /// than coming back as a value, so callers that must continue need a try block around it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetFromRobot mirrors SetToRobot with the next DispId and the same in-only info argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Connection server. CreateInfo and Create return new interface objects. GetInfo, Get, Delete,
    /// Calculate, CalculateNote and Exist each take an int num. Find and FindWithId return an int
    /// of the same type, and GetAllNumbers returns an IRobotNumbersArray.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578C7-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RJointConnectionServerClass : IRJointConnectionServer, RJointConnectionServer
    {

        /// <summary>
        /// CreateInfo takes no argument and returns an RJointConnectionInfo interface, the type
        /// that SetToRobot and GetFromRobot on the joint classes accept. It is the only way shown
        /// to get one without first having a num.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743809)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RJointConnectionInfo CreateInfo();

        /// <summary>
        /// Create returns IRJointConnection, the same type Get returns, with the kind chosen by the
        /// IRJointConnectionType passed in. The result is a runtime callable wrapper around the
        /// native interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743810)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern IRJointConnection Create([System.Runtime.InteropServices.In()] IRJointConnectionType joint_type);

        /// <summary>
        /// GetInfo looks up by num and returns the info interface, while Get called with the same
        /// num returns the connection itself.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RJointConnectionInfo GetInfo([System.Runtime.InteropServices.In()] int num);

        /// <summary>
        /// Get returns an interface for num. If the native method fails for a given num, the
        /// failure surfaces as an exception rather than a null result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern IRJointConnection Get([System.Runtime.InteropServices.In()] int num);

        /// <summary>
        /// Delete gives no result, so a caller that needs to know whether num was present can call
        /// Exist first.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743813)]
        public virtual extern void Delete([System.Runtime.InteropServices.In()] int num);

        /// <summary>
        /// Find sends the selection text as a BSTR and returns a single int, so each call yields
        /// one value rather than a list.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
        public virtual extern int Find([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sel_text);

        /// <summary>
        /// GetAllNumbers returns an IRobotNumbersArray interface, not a managed array, so its
        /// contents are read through that object's own members.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743815)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern IRobotNumbersArray GetAllNumbers();

        /// <summary>
        /// Calculate takes a num and an RJointLoad interface and returns one double. joint_loads is
        /// passed as an interface pointer, so the native side reads the loads through that object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
        public virtual extern double Calculate(
            [System.Runtime.InteropServices.In()] int num, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointLoad joint_loads);

        /// <summary>
        /// CalculateNote takes the same num and loads as Calculate plus a file_path BSTR, and also
        /// returns a double. The managed side passes the path through unchanged, with no check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743817)]
        public virtual extern double CalculateNote(
            [System.Runtime.InteropServices.In()] int num, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointLoad joint_loads, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string file_path);

        /// <summary>
        /// Exist returns int, not bool, so callers must compare the result against a number.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
        public virtual extern int Exist([System.Runtime.InteropServices.In()] int num);

        /// <summary>
        /// FindWithId maps a unique_id to an int of the same type as num, which Get, GetInfo,
        /// Delete and Calculate take.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
        public virtual extern int FindWithId([System.Runtime.InteropServices.In()] int unique_id);

        /// <summary>
        /// SetExt takes an IRJointExtType value and returns nothing, so there is no result to check
        /// beyond a possible exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743820)]
        public virtual extern void SetExt([System.Runtime.InteropServices.In()] IRJointExtType ext);
    }

    /// <summary>
    /// Fixed column base joint. It has the shared SetToRobot pair, material names selected by
    /// IRJointColumnBElementType, and three bolt vectors selected by an int from_anchors_base.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("AF5578DD-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RJointFixedColumnBaseClass : IRJointFixedColumnBase, RJointFixedColumnBase
    {

        /// <summary>
        /// Same DispId as SetToRobot in the other joint classes, with info passed as an in-only
        /// interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetFromRobot fills nothing it returns; it works only through the info object supplied.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetMaterialName uses DispId 1610809362, while the same-named method on
        /// RJointPinnedColumnBaseClass uses 1610809365. DispIds therefore cannot be copied between
        /// these two classes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809362)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetMaterialName([System.Runtime.InteropServices.In()] IRJointColumnBElementType Type);

        /// <summary>
        /// SetMaterialName takes the same Type selector as GetMaterialName, with input sent as a
        /// BSTR; a null input goes across as a null BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809363)]
        public virtual extern void SetMaterialName(
            [System.Runtime.InteropServices.In()] IRJointColumnBElementType Type, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string input);

        /// <summary>
        /// from_anchors_base is a 32-bit int, not a bool. The result is a RobotNamesArray
        /// interface, not a managed array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809375)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotNamesArray BoltsDimensionNamesVector([System.Runtime.InteropServices.In()] int from_anchors_base);

        /// <summary>
        /// BoltsClassVector takes the same selector as BoltsDimensionNamesVector and also returns
        /// names.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809376)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotNamesArray BoltsClassVector([System.Runtime.InteropServices.In()] int from_anchors_base);

        /// <summary>
        /// BoltsDimensionsVector returns a RobotValuesArray for the same selector, giving values
        /// where the two methods above give names.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809377)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotValuesArray BoltsDimensionsVector([System.Runtime.InteropServices.In()] int from_anchors_base);
    }

    /// <summary>
    /// Gusset cross joint wrapper with the shared SetToRobot and GetFromRobot pair.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578F7-F904-11D4-B8BC-0050DA76755E")]
    public class RJointGussetCrossClass : IRJointGussetCross, RJointGussetCross
    {

        /// <summary>
        /// info crosses as an interface pointer; the native object acts on the caller's instance.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// Returns void, so any result reaches the caller only through the info object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Gusset flange joint wrapper, with the same pair and DispIds as the other joint classes.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578F9-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RJointGussetFlangeClass : IRJointGussetFlange, RJointGussetFlange
    {

        /// <summary>
        /// SetToRobot with the shared DispId 1610743811.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetFromRobot with the shared DispId 1610743812.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Simple gusset joint wrapper; its own Guid picks the native class that new creates.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578EF-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RJointGussetSimpleClass : IRJointGussetSimple, RJointGussetSimple
    {

        /// <summary>
        /// Same signature and DispId as every other SetToRobot in this namespace.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// Same signature and DispId as every other GetFromRobot in this namespace.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Knee joint wrapper with the shared SetToRobot and GetFromRobot pair.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578C6-F904-11D4-B8BC-0050DA76755E")]
    public class RJointKneeClass : IRJointKnee, RJointKnee
    {

        /// <summary>
        /// A failing native call raises an exception here instead of returning a status.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// The info argument is in-only, so the caller keeps the same reference after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Pinned column base wrapper. It has the same members as RJointFixedColumnBaseClass but its
    /// own Guid, and its material and bolt methods use higher DispIds.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578D5-F904-11D4-B8BC-0050DA76755E")]
    public class RJointPinnedColumnBaseClass : IRJointPinnedColumnBase, RJointPinnedColumnBase
    {

        /// <summary>
        /// SetToRobot shares its DispId with the other joint classes, even though the material and
        /// bolt DispIds below differ from the fixed base.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetFromRobot keeps the shared DispId 1610743812.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// DispId 1610809365, three above the matching method on RJointFixedColumnBaseClass.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809365)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetMaterialName([System.Runtime.InteropServices.In()] IRJointColumnBElementType Type);

        /// <summary>
        /// SetMaterialName uses the next DispId after GetMaterialName, as on the fixed base, with
        /// input passed as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809366)]
        public virtual extern void SetMaterialName(
            [System.Runtime.InteropServices.In()] IRJointColumnBElementType Type, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string input);

        /// <summary>
        /// DispId 1610809376 here is the DispId of BoltsClassVector on the fixed base, so reusing a
        /// number across the two classes would call a different method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809376)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotNamesArray BoltsDimensionNamesVector([System.Runtime.InteropServices.In()] int from_anchors_base);

        /// <summary>
        /// Takes the same int selector and returns a RobotNamesArray interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809377)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotNamesArray BoltsClassVector([System.Runtime.InteropServices.In()] int from_anchors_base);

        /// <summary>
        /// Returns a RobotValuesArray interface for the given selector, one DispId above the fixed
        /// base's equivalent.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809378)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotValuesArray BoltsDimensionsVector([System.Runtime.InteropServices.In()] int from_anchors_base);
    }

    /// <summary>
    /// Profile wrapper with two editing calls, neither of which returns a value.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("AF5578C9-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RJointProfileClass : IRJointProfile, RJointProfile
    {

        /// <summary>
        /// Edit takes an IRJointConnectionType, the same type RJointConnectionServerClass.Create
        /// takes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
        public virtual extern void Edit([System.Runtime.InteropServices.In()] IRJointConnectionType ctype);

        /// <summary>
        /// EditComponent takes an IRJointComponentType instead. Its DispId, 1610743819, is not
        /// adjacent to Edit's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
        public virtual extern void EditComponent([System.Runtime.InteropServices.In()] IRJointComponentType ctype);
    }

    /// <summary>
    /// Tube joint wrapper with the shared SetToRobot and GetFromRobot pair.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.GuidAttribute("AF5578EA-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RJointTubeClass : IRJointTube, RJointTube
    {

        /// <summary>
        /// SetToRobot passes the caller's info object as an interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// GetFromRobot returns nothing; results arrive only through info.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Wrapper for the joint with angles, with the shared SetToRobot and GetFromRobot pair.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("AF5578E5-F904-11D4-B8BC-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    public class RJointWithAnglesClass : IRJointWithAngles, RJointWithAngles
    {

        /// <summary>
        /// Same DispId and signature as the other SetToRobot methods.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        public virtual extern void SetToRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);

        /// <summary>
        /// Same DispId and signature as the other GetFromRobot methods.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        public virtual extern void GetFromRobot([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RJointConnectionInfo info);
    }

    /// <summary>
    /// Add-in manager wrapper with a single method.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("B3DCA385-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RobotAddInMngrClass : IRobotAddInMngr, RobotAddInMngr
    {

        /// <summary>
        /// InstallCommand takes two int ids, an add-in id and a command id, and returns an int, so
        /// its outcome must be read as a number.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743808)]
        public virtual extern int InstallCommand(
            [System.Runtime.InteropServices.In()] int add_in_id, 
            [System.Runtime.InteropServices.In()] int cmd_id);
    }

    /// <summary>
    /// Add-in registrar. Along with RDimStreamClass and RDimUnitsClass, it is one of only three
    /// classes here that carry TypeLibType 2.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("B3DCA37A-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    public class RobotAddInRegistrarClass : IRobotAddInRegistrar, RobotAddInRegistrar
    {

        /// <summary>
        /// Register returns bool, while Unregister returns nothing, so only registration reports a
        /// result to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
        public virtual extern bool Register();

        /// <summary>
        /// Unregister has no result; a native failure shows up only as an exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743817)]
        public virtual extern void Unregister();

        /// <summary>
        /// InstallMenu sends menu_name as a BSTR and options as a RobotCmdList interface pointer,
        /// and returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
        public virtual extern bool InstallMenu(
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string menu_name, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] RobotCmdList options);
    }

    /// <summary>
    /// Advanced result server wrapper exposing one query.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("B3DCA3D5-DBD7-11D4-B89F-0050DA76755E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class RobotAdvancedResultServerClass : IRobotAdvancedResultServer, RobotAdvancedResultServer
    {

        /// <summary>
        /// FootfallValue takes a node number and a case number as ints and returns a
        /// RobotFootfallResults interface, not a managed object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern RobotFootfallResults FootfallValue(
            [System.Runtime.InteropServices.In()] int _node, 
            [System.Runtime.InteropServices.In()] int _case);
    }

    /// <summary>
    /// Background wrapper exposing only Save.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("D1D8969F-C236-490E-8DBE-864CD395AB7A")]
    public class RobotBackgroundClass : IRobotBackground, RobotBackground
    {

        /// <summary>
        /// Save takes no arguments and returns bool, so what it saves and where is decided by the
        /// native object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
        public virtual extern bool Save();
    }
}

' Wraps a late-bound COM object. CreateCOMObject builds an instance from a class ID string, and
' the subclass constructors store it in the protected COMObj field. The Invoke family then calls
' members on that object by name through reflection. SysNComProxyV2 and SysNComProxyV4 each choose
' between two class IDs by process bitness, and expose the object cast to ISysn and its REP
' property cast to IREP. The Invoke family and COMObjectInstance return Nothing when no object is
' held, so a failed activation shows up as Nothing results rather than as an exception.
Imports syspathsLib

Namespace REX.DRevit2Robot.REX.Common.Engine.Proxy

	Public Class COMObject
        Protected COMObj As Object

		''' <summary>
		''' Returns Nothing if activation throws, for example when the class is not registered. A
		''' malformed ClsId still throws from the Guid constructor, because that call sits outside
		''' the Try.
		''' </summary>
		Public Function CreateCOMObject(ByVal ClsId As String) As Object
			Dim ObjectGuid As Guid
			ObjectGuid = New Guid(ClsId)

			Dim ObjType As System.Type
			ObjType = Type.GetTypeFromCLSID(ObjectGuid, False)

			Try
				Return Activator.CreateInstance(ObjType)
			Catch e As Exception
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Replaces any held object without releasing the previous one.
		''' </summary>
		Public Sub SetCOMObject(ByRef Obj As Object)
			COMObj = Obj
		End Sub

		Public Function InvokeGet(ByVal PropertyName As String) As Object
			Return Invoke(PropertyName, Reflection.BindingFlags.GetProperty)
		End Function
		Public Sub InvokePut(ByVal PropertyName As String, ByVal Value As Object)
			Dim args(0) As Object
			args(0) = Value
			Invoke(PropertyName, Reflection.BindingFlags.SetProperty, args)
		End Sub

		Public Function Invoke(ByVal MethodName As String) As Object
			Return Invoke(MethodName, Reflection.BindingFlags.InvokeMethod)
		End Function

		Public Function Invoke(ByVal MethodName As String, ByVal ParamArray args() As Object) As Object
            Return Invoke(MethodName, Reflection.BindingFlags.InvokeMethod, args)
		End Function
		''' <summary>
		''' All the other invoke helpers end here. bFlags selects a property get, a property set or
		''' a method call, and args are passed positionally.
		''' </summary>
		Public Function Invoke(ByVal Name As String, ByVal bFlags As System.Reflection.BindingFlags, ByVal ParamArray args() As Object) As Object
			If COMObj Is Nothing Then Return Nothing

			Return COMObj.GetType().InvokeMember(Name, bFlags, Nothing, COMObj, args)
		End Function

		''' <summary>
		''' Variant for COM members with by-reference parameters: mods marks which entries of args
		''' are passed ByRef, so their updated values can come back in args.
		''' </summary>
		Public Function InvokeRef(ByVal Name As String, ByVal bFlags As System.Reflection.BindingFlags, ByRef mods() As System.Reflection.ParameterModifier, ByRef args() As Object) As Object
			If COMObj Is Nothing Then Return Nothing
			Return COMObj.GetType().InvokeMember(Name, bFlags, Nothing, COMObj, args, mods, Nothing, Nothing)
		End Function

        Public ReadOnly Property COMObjectInstance() As Object
            Get
                Return COMObj
            End Get
        End Property


		''' <summary>
		''' Decrements the reference count of the runtime callable wrapper for the held object. The
		''' field still references the wrapper afterwards.
		''' </summary>
		Public Sub Release()
            Runtime.InteropServices.Marshal.ReleaseComObject(COMObj)
		End Sub
	End Class

	Public Class SysNComProxyV2
        Inherits COMObject

		Sub New()

			' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one, so the class ID that
			' matches the running process is chosen.
			If (IntPtr.Size = 8) Then
                COMObj = CreateCOMObject("6632E8EB-CCBA-4569-814C-78856577222C")
			Else
                COMObj = CreateCOMObject("B150E9D0-0510-4BC4-AA99-BB7B805BC858")
			End If
		End Sub

		Public ReadOnly Property ObjectInterface() As syspathsLib.ISysn
			Get
				Return DirectCast(COMObj, ISysn)
			End Get
		End Property

		Public ReadOnly Property REP() As syspathsLib.IREP
			Get
				' REP is read late-bound through InvokeGet and then cast. If no object is held,
				' Nothing passes through the cast unchanged.
				Return DirectCast(InvokeGet("REP"), IREP)
			End Get
		End Property
	End Class

	Public Class SysNComProxyV4
        Inherits COMObject

        Sub New()

            If (IntPtr.Size = 8) Then
                COMObj = CreateCOMObject("10634831-C495-4d64-82F6-B60E0A938109")
            Else
                COMObj = CreateCOMObject("ADDA5EE4-147C-42A0-8ED4-05907334B1BB")
            End If
        End Sub

		Public ReadOnly Property ObjectInterface() As syspathsLib.ISysn
			Get
				Return DirectCast(COMObj, ISysn)
			End Get
		End Property

		Public ReadOnly Property REP() As syspathsLib.IREP
			Get
				Return DirectCast(InvokeGet("REP"), IREP)
			End Get
		End Property
	End Class


End Namespace

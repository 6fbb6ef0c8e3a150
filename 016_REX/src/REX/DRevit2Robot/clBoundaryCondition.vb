' Holds one Revit boundary condition as plain fields for exchange with Robot. Init reads the
' element's id, label, type, preset, six direction states and restraint values through
' ExchangeBridge.RevitParameters, and converts its point through clTransform. The fields can then
' be compared with SameAs or classified by the Is...BoundaryCondition predicates. Those predicates
' test the direction states against REXConst.BCFixed and BCFree, or the preset against
' BCUserDefined. Both constructors run Clear first, so any parameter the element lacks leaves its
' field at zero. The Lin predicates check only RX among the rotations, and the Sur predicates
' check no rotations.
Imports REX.DRevit2Robot.REX.Common
Imports REX.DRevit2Robot.REX.Common.Engine.Support

Imports Autodesk.Revit
Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot
Partial Public Class clBoundaryCondition
    Public RevitElemId As ElementId

    Public RobotUserNumber As Long
    Public RobotUniqueId As Long

    Public Name As String

    ''' <summary>
    ''' Written by clTransform.Instance.PointRST2RSA from the element's Point in Init.
    ''' </summary>
    Public X As Double
    Public Y As Double
    Public Z As Double

    ''' <summary>
    ''' Read from BOUNDARY_CONDITIONS_TYPE. Init treats the value 2, equal to BCSurface, as a
    ''' surface condition.
    ''' </summary>
    Public [Type] As Integer

    ''' <summary>
    ''' Preset read from BOUNDARY_PARAM_PRESET. The Return...StateString helpers turn it into a
    ''' name, and IsUserDefinedBoundaryCondition compares it with REXConst.BCUserDefined.
    ''' </summary>
    Public State As Integer

    ''' <summary>
    ''' Per-direction states read from the BOUNDARY_DIRECTION_* parameters; the predicates compare
    ''' them with REXConst.BCFixed and BCFree.
    ''' </summary>
    Public UXState As Integer
    Public UYState As Integer
    Public UZState As Integer
    Public RXState As Integer
    Public RYState As Integer
    Public RZState As Integer

    ''' <summary>
    ''' Restraint values. Init fills them from the area, linear or point restraint parameters, and
    ''' whichever group is read last wins.
    ''' </summary>
    Public UX As Double
    Public UY As Double
    Public UZ As Double
    Public RX As Double
    Public RY As Double
    Public RZ As Double

    Public Const BCPoint As Integer = 0
    Public Const BCCurve As Integer = 1
    Public Const BCSurface As Integer = 2

    Public Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' An element that is not BoundaryConditions leaves the object fully cleared, including the
    ''' Robot numbers passed in.
    ''' </summary>
    Public Sub New(ByVal Elem As Element, ByVal RM_UserNumber As Long, ByVal RM_UniqueId As Long)
        Clear()

        If TypeOf Elem Is BoundaryConditions Then
            Call Init(CType(Elem, BoundaryConditions), RM_UserNumber, RM_UniqueId)
        End If
    End Sub

    ''' <summary>
    ''' Name is not reset here, so a new object keeps Name as Nothing until Init finds the label
    ''' parameter.
    ''' </summary>
    Public Sub Clear()
        RevitElemId = New ElementId(0)

        RobotUserNumber = 0
        RobotUniqueId = 0

        X = 0.0
        Y = 0.0
        Z = 0.0

        [Type] = 0

        State = 0

        UXState = 0
        UYState = 0
        UZState = 0
        RXState = 0
        RYState = 0
        RZState = 0

        UX = 0.0
        UY = 0.0
        UZ = 0.0
        RX = 0.0
        RY = 0.0
        RZ = 0.0
    End Sub

    Public Sub Init(ByVal Elem As BoundaryConditions, ByVal RM_UserNumber As Long, ByVal RM_UniqueId As Long)
        ' A new ElementId is built from the element's integer id value.
        RevitElemId = New ElementId((CType(Elem, Element)).Id.IntegerValue)

        RobotUserNumber = RM_UserNumber
        RobotUniqueId = RM_UniqueId

        ' Each lookup below writes its field only when the parameter exists, so a missing
        ' parameter keeps the value from Clear.
        Dim myParameter As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Elem, "RMNode_Labels")
        If Not (myParameter Is Nothing) Then
            Name = myParameter.AsString
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_CONDITIONS_TYPE)
        If Not (myParameter Is Nothing) Then
            [Type] = myParameter.AsInteger
        End If

        clTransform.Instance.PointRST2RSA(Elem.Point.X, Elem.Point.Y, Elem.Point.Z, X, Y, Z)

        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_PARAM_PRESET)
        If Not (myParameter Is Nothing) Then
            State = myParameter.AsInteger
        End If

        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_DIRECTION_X)
        If Not (myParameter Is Nothing) Then
            UXState = myParameter.AsInteger
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_DIRECTION_Y)
        If Not (myParameter Is Nothing) Then
            UYState = myParameter.AsInteger
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_DIRECTION_Z)
        If Not (myParameter Is Nothing) Then
            UZState = myParameter.AsInteger
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_DIRECTION_ROT_X)
        If Not (myParameter Is Nothing) Then
            RXState = myParameter.AsInteger
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_DIRECTION_ROT_Y)
        If Not (myParameter Is Nothing) Then
            RYState = myParameter.AsInteger
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_DIRECTION_ROT_Z)
        If Not (myParameter Is Nothing) Then
            RZState = myParameter.AsInteger
        End If


        ' The values are zeroed again before the three groups below. The groups run in the order
        ' area, linear, point, so a later group overwrites UX, UY, UZ and RX when several are
        ' present.
        UX = 0.0
        UY = 0.0
        UZ = 0.0
        RX = 0.0
        RY = 0.0
        RZ = 0.0

        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_AREA_RESTRAINT_X)
        If Not (myParameter Is Nothing) Then
            ' Area values are divided by 0.09290304; for example, a stored 0.09290304 gives 1.
            UX = myParameter.AsDouble / 0.09290304
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_AREA_RESTRAINT_Y)
        If Not (myParameter Is Nothing) Then
            UY = myParameter.AsDouble / 0.09290304
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_AREA_RESTRAINT_Z)
        If Not (myParameter Is Nothing) Then
            UZ = myParameter.AsDouble / 0.09290304
        End If

        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_LINEAR_RESTRAINT_X)
        If Not (myParameter Is Nothing) Then
            ' Linear values are divided by FeetToMeters. Only X has a linear rotation parameter,
            ' so RY and RZ stay 0 in this group.
            UX = myParameter.AsDouble / RevitRobotExchange.ExchangeBridge.FeetToMeters
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_LINEAR_RESTRAINT_Y)
        If Not (myParameter Is Nothing) Then
            UY = myParameter.AsDouble / RevitRobotExchange.ExchangeBridge.FeetToMeters
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_LINEAR_RESTRAINT_Z)
        If Not (myParameter Is Nothing) Then
            UZ = myParameter.AsDouble / RevitRobotExchange.ExchangeBridge.FeetToMeters
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_LINEAR_RESTRAINT_ROT_X)
        If Not (myParameter Is Nothing) Then
            ' Multiplied once by FeetToMeters and by 180/π. With FeetToMeters = f, a stored π
            ' gives 180·f.
            RX = myParameter.AsDouble * RevitRobotExchange.ExchangeBridge.FeetToMeters * 180.0 / Math.PI
        End If

        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_RESTRAINT_X)
        If Not (myParameter Is Nothing) Then
            ' Point restraints are taken without scaling and replace any area or linear value read
            ' above.
            UX = myParameter.AsDouble
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_RESTRAINT_Y)
        If Not (myParameter Is Nothing) Then
            UY = myParameter.AsDouble
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_RESTRAINT_Z)
        If Not (myParameter Is Nothing) Then
            UZ = myParameter.AsDouble
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_RESTRAINT_ROT_X)
        If Not (myParameter Is Nothing) Then
            ' Point rotations are multiplied by FeetToMeters squared and by 180/π. With
            ' FeetToMeters = f, a stored π gives 180·f².
            RX = myParameter.AsDouble * RevitRobotExchange.ExchangeBridge.FeetToMeters * RevitRobotExchange.ExchangeBridge.FeetToMeters * 180.0 / Math.PI
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_RESTRAINT_ROT_Y)
        If Not (myParameter Is Nothing) Then
            RY = myParameter.AsDouble * RevitRobotExchange.ExchangeBridge.FeetToMeters * RevitRobotExchange.ExchangeBridge.FeetToMeters * 180.0 / Math.PI
        End If
        myParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(Elem, BuiltInParameter.BOUNDARY_RESTRAINT_ROT_Z)
        If Not (myParameter Is Nothing) Then
            RZ = myParameter.AsDouble * RevitRobotExchange.ExchangeBridge.FeetToMeters * RevitRobotExchange.ExchangeBridge.FeetToMeters * 180.0 / Math.PI
        End If

        'Surface
        If [Type] = 2 Then
            ' For type 2 all three rotation states are forced to 1, replacing what the direction
            ' parameters gave.
            RXState = 1
            RYState = 1
            RZState = 1
        End If
    End Sub

    ''' <summary>
    ''' Compares Type, State, the six states and the six values by exact equality; Name, position
    ''' and ids are not compared. VB's And evaluates every operand, and passing Nothing as other
    ''' raises NullReferenceException.
    ''' </summary>
    Public Function SameAs(ByVal other As clBoundaryCondition) As Boolean
        Dim ReturnValue As Boolean = False
        If [Type] = other.Type And _
            State = other.State And _
            UXState = other.UXState And _
            UYState = other.UYState And _
            UZState = other.UZState And _
            RXState = other.RXState And _
            RYState = other.RYState And _
            RZState = other.RZState And _
            UX = other.UX And _
            UY = other.UY And _
            UZ = other.UZ And _
            RX = other.RX And _
            RY = other.RY And _
            RZ = other.RZ Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    Private Sub SetStateParameter(ByVal a_Param As Parameter, ByVal a_StateValue As Integer)
        If Not (a_Param Is Nothing) Then
            a_Param.Set(a_StateValue)
        End If
    End Sub

    ''' <summary>
    ''' True when exactly one of RMpar and MyPar equals REXConst.BCFixed. Fixed against free gives
    ''' True, while two fixed values, or two different non-fixed values, give False.
    ''' </summary>
    Public Function Need2SynchronizeOneParameter(ByVal RMpar As Integer, ByVal MyPar As Integer, ByVal parEnum As BuiltInParameter) As Boolean
        Dim ReturnValue As Boolean = False
        If (Not RMpar = REXConst.BCFixed And MyPar = REXConst.BCFixed) Or (RMpar = REXConst.BCFixed And Not MyPar = REXConst.BCFixed) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Uses the same exactly-one-fixed test as Need2SynchronizeOneParameter, and writes RMpar only
    ''' when that test passes.
    ''' </summary>
    Public Sub SynchronizeOneParameter(ByVal RMpar As Integer, ByVal MyPar As Integer, ByVal parEnum As BuiltInParameter)
        If (Not RMpar = REXConst.BCFixed And MyPar = REXConst.BCFixed) Or (RMpar = REXConst.BCFixed And Not MyPar = REXConst.BCFixed) Then
            SetStateParameter(parEnum, RMpar)
        End If
    End Sub

    ''' <summary>
    ''' Maps State 0, 1 and 2 to names; any other value gives an empty string.
    ''' </summary>
    Private Function ReturnStateString() As String
        Dim ReturnValue As String = ""
        If State = 0 Then
            ReturnValue = "Fixed"
        ElseIf State = 1 Then
            ReturnValue = "Pinned"
        ElseIf State = 2 Then
            ReturnValue = "Roller"
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Names only States 0 and 1; any other value gives an empty string.
    ''' </summary>
    Private Function ReturnSurStateString() As String
        Dim ReturnValue As String = ""
        If State = 0 Then
            ReturnValue = "Fixed"
        ElseIf State = 1 Then
            ReturnValue = "Pinned"
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Names only State 1; any other value gives an empty string.
    ''' </summary>
    Private Function ReturnLinStateString() As String
        Dim ReturnValue As String = ""
        If State = 1 Then
            ReturnValue = "Pinned"
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' All six states must equal BCFree. AndAlso skips the rotation checks once a translation test
    ''' fails.
    ''' </summary>
    Public Function IsFreeBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFree And UYState = REXConst.BCFree And UZState = REXConst.BCFree AndAlso _
        (RXState = REXConst.BCFree And RYState = REXConst.BCFree And RZState = REXConst.BCFree) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Tests the three translations and RXState only; RY and RZ do not affect the result.
    ''' </summary>
    Public Function IsFreeLinBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFree And UYState = REXConst.BCFree And UZState = REXConst.BCFree AndAlso _
        RXState = REXConst.BCFree Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    Public Function IsFreeSurBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFree And UYState = REXConst.BCFree And UZState = REXConst.BCFree Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' True only for UX and UY free, UZ fixed and all three rotations free. Fixing UX as well gives
    ''' False.
    ''' </summary>
    Public Function IsRollerBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFree And UYState = REXConst.BCFree And UZState = REXConst.BCFixed AndAlso _
            (RXState = REXConst.BCFree And RYState = REXConst.BCFree And RZState = REXConst.BCFree) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' All translations fixed and all rotations free.
    ''' </summary>
    Public Function IsPinnedBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFixed And UYState = REXConst.BCFixed And UZState = REXConst.BCFixed AndAlso _
        (RXState = REXConst.BCFree And RYState = REXConst.BCFree And RZState = REXConst.BCFree) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Tests the translations and RXState only.
    ''' </summary>
    Public Function IsPinnedLinBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFixed And UYState = REXConst.BCFixed And UZState = REXConst.BCFixed AndAlso _
        RXState = REXConst.BCFree Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Needs only the three translations fixed; the rotation states are not checked.
    ''' </summary>
    Public Function IsPinnedSurBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFixed And UYState = REXConst.BCFixed And UZState = REXConst.BCFixed Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' All six states must equal BCFixed.
    ''' </summary>
    Public Function IsFixedBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFixed And UYState = REXConst.BCFixed And UZState = REXConst.BCFixed AndAlso _
        (RXState = REXConst.BCFixed And RYState = REXConst.BCFixed And RZState = REXConst.BCFixed) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Tests the translations and RXState only.
    ''' </summary>
    Public Function IsFixedLinBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If UXState = REXConst.BCFixed And UYState = REXConst.BCFixed And UZState = REXConst.BCFixed AndAlso _
        RXState = REXConst.BCFixed Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    Public Function IsFixedSurBoundaryCondition() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Decided by State alone, not by the direction states. The Lin and Sur variants below give the
    ''' same answer.
    ''' </summary>
    Public Function IsUserDefinedBoundaryCondition() As Boolean
        Dim ReturnValue As Boolean = False
        If State = REXConst.BCUserDefined Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    Public Function IsUserDefinedLinBoundaryCondition() As Boolean
        Return IsUserDefinedBoundaryCondition()
    End Function

    Public Function IsUserDefinedSurBoundaryCondition() As Boolean
        Return IsUserDefinedBoundaryCondition()
    End Function
End Class
End Namespace

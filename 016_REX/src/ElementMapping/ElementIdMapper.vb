' Translates an array of element identifiers from one steel connection context to another,
' returning one integer per input in the same order, with the actual lookup done by RobotIdOf or
' RevitIdOf.
Option Compare Text

Imports REX.Common.Steel


Namespace ElementMapping
Friend Partial Class ElementIdMapper
    Implements REX.Common.Steel.Connections.IElementMapper
    Public Function MapElements(contextFrom As REX.API.Steel.ESteelConnectionContext, contextTo As REX.API.Steel.ESteelConnectionContext, elementsFrom() As Object) As Object() Implements REX.Common.Steel.Connections.IElementMapper.MapElements
        Dim it As Integer
        Dim id As Integer = 0
        Dim e As Autodesk.Revit.DB.Element
        ' Sized to match the input, so an empty input array gives back an empty array rather than
        ' Nothing.
        Dim m_result(elementsFrom.Length - 1) As Object
        For it = 0 To elementsFrom.Length - 1
            If contextFrom = REX.API.Steel.ESteelConnectionContext.Rebar And contextTo = REX.API.Steel.ESteelConnectionContext.FemModel Then
                ' Rebar-side inputs must be Revit elements, and the cast throws for anything else.
                e = CType(elementsFrom(it), Autodesk.Revit.DB.Element)
                id = e.Id.IntegerValue
                id = RobotIdOf(id)
            ElseIf contextFrom = REX.API.Steel.ESteelConnectionContext.FemModel And contextTo = REX.API.Steel.ESteelConnectionContext.Rebar Then
                ' FemModel-side inputs are numeric ids converted with CInt.
                id = CInt(elementsFrom(it))
                id = RevitIdOf(id)
            End If
            ' A zero id from either lookup aborts the whole mapping, so callers get Nothing
            ' instead of a partly filled array.
            If id = 0 Then Return Nothing
            m_result(it) = id
        Next
        Return m_result
    End Function
End Class
End Namespace

Imports REX.DRevit2Robot.REX.Common.Engine.Support
Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot
Partial Public Class clBoundaryCondition

    ''' <summary>
    ''' Name of the Robot support label: the preset text of the condition's kind (point, line,
    ''' surface); for other states the label stored on the element, else "Revit" followed by the
    ''' fixed directions, e.g. "Revit UX UY UZ".
    ''' </summary>
    Public Function GetLabelName() As String
        Dim labelName As String
        Select Case [Type]
            Case 1
                labelName = ReturnLinStateString()
            Case 2
                labelName = ReturnSurStateString()
            Case Else
                labelName = ReturnStateString()
        End Select
        If labelName <> "" Then Return labelName
        If Name IsNot Nothing AndAlso Trim(Name) <> "" Then Return Trim(Name)
        labelName = "Revit"
        If UXState = REXConst.BCFixed Then labelName &= " UX"
        If UYState = REXConst.BCFixed Then labelName &= " UY"
        If UZState = REXConst.BCFixed Then labelName &= " UZ"
        If RXState = REXConst.BCFixed Then labelName &= " RX"
        If RYState = REXConst.BCFixed Then labelName &= " RY"
        If RZState = REXConst.BCFixed Then labelName &= " RZ"
        Return labelName
    End Function

    ''' <summary>
    ''' Writes a state into the element's built-in parameter.
    ''' </summary>
    Public Sub SetStateParameter(ByVal parEnum As BuiltInParameter, ByVal stateValue As Integer)
        SetStateParameter(RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(RevitSections.SectionLoader.GetElement(RevitElemId), parEnum), stateValue)
    End Sub

End Class
End Namespace

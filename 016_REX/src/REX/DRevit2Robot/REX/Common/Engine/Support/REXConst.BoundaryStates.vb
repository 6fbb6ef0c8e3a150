Namespace REX.DRevit2Robot.REX.Common.Engine.Support
    Partial Public Class REXConst
        ''' <summary>
        ''' States of one direction of a Revit boundary condition (BOUNDARY_DIRECTION_*): fixed or
        ''' released.
        ''' </summary>
        Public Const BCFixed As Integer = 0
        Public Const BCFree As Integer = 1
        ''' <summary>
        ''' The user-defined preset of a boundary condition (BOUNDARY_PARAM_PRESET), after fixed,
        ''' pinned and roller.
        ''' </summary>
        Public Const BCUserDefined As Integer = 3
    End Class
End Namespace

' Holds the version name used to locate the REX install, and a validity check that returns True
' unconditionally.
Namespace REX.DRevit2Robot.REX.Common.Engine.Support
    Public Class REXConst
        Public Const REX_DedicatedVersionName = "2011"
        Private ExpirationDate As Date
        Private Const ExpirationString As String = "The Beta version of Extensions {1} has expired on {0}"
        Public Function CheckValidity() As Boolean
            Return True
        End Function
    End Class
End Namespace

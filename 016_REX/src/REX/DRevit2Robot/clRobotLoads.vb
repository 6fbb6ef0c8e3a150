Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
' Last update: 29.03.2017
Public Class clRobotLoads

End Class
End Namespace

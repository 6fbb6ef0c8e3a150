Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot

' Last update: 29.03.2017
Public Class clRobotLoadItem

End Class
End Namespace

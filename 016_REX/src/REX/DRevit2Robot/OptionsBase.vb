' Empty class in this namespace with no members.
Option Compare Text
Namespace REX.DRevit2Robot
Public Class OptionsBase

End Class
End Namespace

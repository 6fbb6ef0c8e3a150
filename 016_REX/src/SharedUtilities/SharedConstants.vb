' Constants shared across the tool: its identifier and three ordered result levels.
Namespace SharedUtilities

Module SharedConstants
    Public Const ToolIdentifier = "DRevit2Robot"
    Public Const ResultNone = 0
    Public Const ResultPartial = 1
    Public Const ResultFull = 2
End Module

End Namespace

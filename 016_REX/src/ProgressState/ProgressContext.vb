' Holds the REX context passed to Initialize and exposes its progress object through Progress, so
' Initialize must run before Progress, SaveProgressState or RestoreProgressState is used.
' SaveProgressState copies header, text, position and steps into private fields.
' RestoreProgressState calls ShowIfClosed and then writes those fields back.
Namespace ProgressState
Partial Module ProgressContext

#Region "selected Context access"
    Public Context As Autodesk.REX.Common.REXContext

    Private IsInitialized As Boolean = False

    Sub Initialize(ByVal working_context As Autodesk.REX.Common.REXContext)

        Context = working_context

        IsInitialized = True

    End Sub
#End Region

#Region "Progress Bar"

    Private savedHeader As String
    Private savedText As String
    Private savedPosition As Integer
    Private savedSteps As Integer


    Sub SaveProgressState()
        savedHeader = Progress.Header
        savedText = Progress.Text
        savedPosition = Progress.Position
        savedSteps = Progress.Steps
    End Sub
    Sub RestoreProgressState()
        Call ShowIfClosed()

        Progress.Header = savedHeader
        Progress.Text = savedText
        Progress.Steps = savedSteps
        Progress.Position = savedPosition

    End Sub

    ReadOnly Property Progress() As Autodesk.REX.Common.IREXProgress

        ' Access Progress object using Context
        Get
            Return Context.Engine.System.Tools.Progress
        End Get

    End Property
    ReadOnly Property SafeSteps() As Integer
        Get
            ' Any failure while reading the steps jumps to errEnd, including a Context that was
            ' never initialized. The property then returns DefaultSteps, which is 100.
            On Error GoTo errEnd
            Return Context.Engine.System.Tools.Progress.Steps
errEnd:
            Return DefaultSteps
        End Get

    End Property

    Private DefaultSteps As Integer = 100


#End Region

End Module
End Namespace

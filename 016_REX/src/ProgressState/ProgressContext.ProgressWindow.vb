Namespace ProgressState
''' <summary>
''' The progress window of the exchange: open/close, title and text, step range and steps, as the
''' send and update pipelines call it. Every call goes to the engine's progress object of Context.
''' </summary>
Partial Module ProgressContext

#Region "Progress window"
    ''' <summary>
    ''' Id of the element that the last report named (0 for a stage).
    ''' </summary>
    Public CurrentElementId As Integer = 0

    Private isOpen As Boolean = False
    Private suspended As Boolean = False

    ''' <summary>
    ''' Shows the progress window over the host window; Nothing happens without a context.
    ''' </summary>
    Sub Open()
        If Context Is Nothing Then Return
        Progress.Show(RevitSections.SectionLoader.RevitWindow)
        isOpen = True
    End Sub

    Sub Close()
        If Context Is Nothing Then Return
        Progress.Hide()
        isOpen = False
    End Sub

    Sub ShowProgress()
        Open()
    End Sub

    Sub HideProgress()
        Close()
    End Sub

    ''' <summary>
    ''' Hides the window around a modal dialog, keeping its header, text and position.
    ''' </summary>
    Sub SuspendProgress()
        If Context Is Nothing Then Return
        SaveProgressState()
        suspended = isOpen
        Close()
    End Sub

    Sub ResumeProgress()
        If Context Is Nothing Then Return
        If suspended Then
            RestoreProgressState()
        End If
        suspended = False
    End Sub

    ''' <summary>
    ''' RestoreProgressState shows the window again before it puts the saved values back.
    ''' </summary>
    Private Sub ShowIfClosed()
        If Not isOpen Then Open()
    End Sub

    Sub SetTitle(ByVal title As String)
        If Context Is Nothing Then Return
        Progress.Header = title
    End Sub

    Sub SetCaption(ByVal title As String)
        SetTitle(title)
    End Sub

    Sub SetText(ByVal text As String)
        If Context Is Nothing Then Return
        Progress.Text = text
    End Sub

    Sub SetStatusLabel(ByVal text As String)
        SetText(text)
    End Sub
#End Region

#Region "Steps"
    ''' <summary>
    ''' Sets the number of steps of the coming loop and puts the bar back at its start; 0 ends the
    ''' loop.
    ''' </summary>
    Sub SetProgressRange(ByVal steps As Integer)
        If Context Is Nothing Then Return
        If steps < 0 Then steps = 0
        Progress.Steps = steps
        Progress.Position = 0
    End Sub

    Sub SetMaximum(ByVal steps As Integer)
        SetProgressRange(steps)
    End Sub

    Sub SetProgressCount(ByVal steps As Integer)
        SetProgressRange(steps)
    End Sub

    Sub SetProgressTotal(ByVal steps As Integer)
        SetProgressRange(steps)
    End Sub

    Sub SetStepCount(ByVal steps As Integer)
        SetProgressRange(steps)
    End Sub

    Sub SetProgressBarDefaultStepValue(ByVal steps As Integer)
        SetProgressRange(steps)
    End Sub

    ''' <summary>
    ''' One step forward while the range is not used up.
    ''' </summary>
    Sub StepProgress()
        If Context Is Nothing Then Return
        If Progress.Steps > 0 AndAlso Progress.Position < Progress.Steps Then
            Progress.Step()
        End If
    End Sub

    Sub AdvanceStep()
        StepProgress()
    End Sub

    ''' <summary>
    ''' Shows a text in the window and remembers the element it names (0: a stage, -1: none).
    ''' doStep moves the bar one step on.
    ''' </summary>
    Sub ReportProgress(ByVal text As String, ByVal elementId As Integer, ByVal doStep As Boolean)
        If elementId <> -1 Then CurrentElementId = elementId
        If Context Is Nothing Then Return
        Progress.Text = text
        If doStep Then StepProgress()
    End Sub

    Sub ReportStatus(ByVal text As String, ByVal elementId As Integer, ByVal doStep As Boolean)
        ReportProgress(text, elementId, doStep)
    End Sub

    Sub ReportStep(ByVal text As String, ByVal elementId As Integer, ByVal doStep As Boolean)
        ReportProgress(text, elementId, doStep)
    End Sub

    Sub UpdateProgress(ByVal text As String, ByVal elementId As Integer, ByVal doStep As Boolean)
        ReportProgress(text, elementId, doStep)
    End Sub

    Sub ShowProgress(ByVal text As String, ByVal elementId As Integer, ByVal doStep As Boolean)
        ReportProgress(text, elementId, doStep)
    End Sub

    Sub SetProgressBar(ByVal text As String, ByVal elementId As Integer, ByVal doStep As Boolean)
        ReportProgress(text, elementId, doStep)
    End Sub

    ''' <summary>
    ''' Starts a stage: its text, and a new range of steps (0 leaves the bar as a plain text).
    ''' </summary>
    Sub BeginProgress(ByVal text As String, ByVal steps As Integer, ByVal doStep As Boolean)
        SetProgressRange(steps)
        ReportProgress(text, 0, doStep)
    End Sub

    ''' <summary>
    ''' Lets the window paint the texts and steps of a long loop.
    ''' </summary>
    Sub ShowPendingMessages()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

End Module
End Namespace

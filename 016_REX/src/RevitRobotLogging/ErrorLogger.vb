' Collects log entries into an IREXSystemErrors3 list and shows that list over the Revit window.
' WriteEntry is the single path for every entry, and the Write* wrappers only choose the severity
' and the reference. A reference of 0 starts a new timed stage, and any other value adds an
' indented detail line under the current stage. Stage timing, the start and finish group lines and
' the current context header live in shared fields, so entries must be written in order.
' StartSummary closes the log with the total run time.
Option Compare Text

Imports Autodesk.REX.Common

Namespace RevitRobotLogging

    Friend Partial Class ErrorLogger

        ''' <summary>
        ''' Stamped with Now(): currentTime at each stage entry, startTime at the first stage entry,
        ''' and lastStageTime when the latest stage began. The gaps between them give stage and
        ''' total durations.
        ''' </summary>
        Private currentTime As New REX.DRevit2Robot.clTime
        Private startTime As New REX.DRevit2Robot.clTime
        Private lastStageTime As New REX.DRevit2Robot.clTime
        Private isFirstStage As Boolean = True

        Public Errors As Autodesk.REX.Common.IREXSystemErrors3 = Nothing

        Public Sub New()
            Errors = Nothing
        End Sub

        ''' <summary>
        ''' Returns 0 instead of failing when no error list is available after EnsureErrors.
        ''' </summary>
        Public ReadOnly Property ErrorCount() As Long
            Get
                Me.EnsureErrors()
                If Not Me.Errors Is Nothing Then
                    Return Me.Errors.Count
                End If

                Return 0

            End Get
        End Property

        ''' <summary>
        ''' Does nothing when there is no error list or no Revit window to own the dialog.
        ''' </summary>
        Public Sub ShowErrors()
            Me.EnsureErrors()
            If Not Me.Errors Is Nothing Then
                If RevitSections.SectionLoader.RevitWindow IsNot Nothing Then
                    Me.Errors.Show(True, RevitSections.SectionLoader.RevitWindow)
                End If
            End If

        End Sub

        ''' <summary>
        ''' The context is a header line written again before every detail entry while it is set,
        ''' and it is dropped at each new stage.
        ''' </summary>
        Private contextText As String = "", contextRef As Integer = 0, savedContextText As String = "", savedContextRef As Integer = 0

        ''' <summary>
        ''' Set by WriteEntry according to each entry's severity; ClearErrors does not reset them.
        ''' </summary>
        Private errorLogged As Boolean = False, warningLogged As Boolean = False, messageLogged As Boolean = False

        Private started As Boolean = False, finishing As Boolean = False

        ''' <summary>
        ''' Returns the Boolean flag boxed as Object.
        ''' </summary>
        Public ReadOnly Property HasError() As Object
            Get
                Return errorLogged
            End Get
        End Property

        Public ReadOnly Property HasWarning() As Object
            Get
                Return warningLogged
            End Get
        End Property

        Public ReadOnly Property HasMessage() As Object
            Get
                Return messageLogged
            End Get
        End Property

        ''' <summary>
        ''' Severity comes from the first true flag: bError gives high momentum, bWarning medium,
        ''' and otherwise low. Any entry that is neither an error nor a warning, notes included,
        ''' sets messageLogged.
        ''' </summary>
        Public Sub WriteEntry(ByVal sText As String, Optional ByVal nRef As Integer = 0, Optional ByVal bError As Boolean = False, Optional ByVal bWarning As Boolean = False, Optional ByVal bMessage As Boolean = True)
            Dim nLevel As Autodesk.REX.Common.REXErrorLevel = REXErrorLevel.rMomentumLow
            Dim sLine As String, nTimeBefore As Integer, tsElapsed As TimeSpan, nTimeElapsed As Integer
            Dim sGroupTxt As String = "", oRef As Object = Nothing

            Me.EnsureErrors()
            If Me.Errors Is Nothing Then Return

            If bError Then
                nLevel = REXErrorLevel.rMomentumHigh
                errorLogged = True

            ElseIf bWarning Then
                nLevel = REXErrorLevel.rMomentumMedium
                warningLogged = True

            Else
                messageLogged = True
            End If

            ' A zero reference marks a stage entry. It closes the previous stage with its
            ' duration, may add a start or finish group line, drops the context and restarts the
            ' stage clock.
            If nRef = 0 Then
                Me.currentTime.Now()

                If Me.isFirstStage Then

                Else
                    ' Seconds since the previous stage began, held as an Integer, so 2.6 s becomes
                    ' 3.
                    nTimeBefore = Me.currentTime.time.Subtract(Me.lastStageTime.time).TotalSeconds
                    If 1 Or nTimeBefore > 1 Then
                        sLine = "--> " & String.Format(Localization.LocalizedStrings.LogStageExeTime(), Trim$(Format$(nTimeBefore, "")))
                        Me.Errors.AddError(sLine, sLine, 0, REXErrorLevel.rMomentumLow)
                    End If
                End If

                ' Only the first stage entry ever written gets the date-stamped start line, and it
                ' also fixes startTime for the total.
                If Me.started Then

                Else
                    sGroupTxt = Me.currentTime.FormattedDateTime & " - " & Localization.LocalizedStrings.LogStart() & "."

                    Me.started = True
                    Me.startTime.Now()
                End If

                ' After StartSummary the group line becomes the finish line with the time elapsed
                ' since startTime. It replaces the start line if the summary is the very first
                ' entry.
                If Me.finishing Then
                    tsElapsed = Me.currentTime.time.Subtract(Me.startTime.time)
                    nTimeElapsed = Me.currentTime.time.Subtract(Me.startTime.time).TotalSeconds
                    sGroupTxt = Me.currentTime.FormattedTime & " - " & Localization.LocalizedStrings.LogFinish() & ". " & Localization.LocalizedStrings.LogExeTime() & ": " & Me.currentTime.FormattedTimeSpan(tsElapsed)

                End If
                Me.ClearContext()
                Me.lastStageTime.Now()

                Me.isFirstStage = False
                ' Stage entries carry the string reference rex_group instead of a number.
                oRef = "rex_group"
            Else
                ' A detail entry gets the context header first, at the same severity. A negative
                ' reference, which the wrappers pass instead of 0, takes the context's reference.
                If Not Me.contextText = "" Then
                    sLine = "--> " & Me.contextText
                    Me.Errors.AddError(sLine, sLine, Me.contextRef, nLevel)

                    If nRef < 0 Then
                        nRef = Me.contextRef
                    End If
                End If
                sLine = "--> " & sText
                sText = sLine
            End If

            If oRef Is Nothing Then oRef = nRef

            Me.Errors.AddError(sText, sText, oRef, nLevel)

            ' The group line, if any, is added after the stage entry itself.
            If Not sGroupTxt = "" Then Me.Errors.AddError(sGroupTxt, sGroupTxt, 0, REXErrorLevel.rMomentumLow)

        End Sub

        Public Sub WriteError(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            ' Maps the default 0 to -1 so an error is always a detail line and takes the context
            ' reference when a context is set.
            If nRef = 0 Then nRef = -1

            Me.WriteEntry(sText, nRef, True, False, False)
        End Sub


        Public Sub WriteWarning(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            ' Same reference mapping as WriteError, at medium severity.
            If nRef = 0 Then nRef = -1

            Me.WriteEntry(sText, nRef, False, True, False)
        End Sub


        Public Sub WriteMessage(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            ' Same reference mapping, at low severity.
            If nRef = 0 Then nRef = -1

            Me.WriteEntry(sText, nRef, False, False, True)
        End Sub


        ''' <summary>
        ''' Passes the reference unchanged, so a note with the default 0 starts a new stage.
        ''' </summary>
        Public Sub WriteNote(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            Me.WriteEntry(sText, nRef, False, False, False)
        End Sub

        Public Sub SetContext(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            Me.contextText = sText
            Me.contextRef = nRef

        End Sub


        Public Sub ClearContext()
            Me.contextText = ""
            Me.contextRef = 0


        End Sub

        ''' <summary>
        ''' Single slot, so a second save overwrites the first.
        ''' </summary>
        Public Sub SaveContext()
            Me.savedContextText = Me.contextText
            Me.savedContextRef = Me.contextRef


        End Sub


        Public Sub RestoreContext()
            Me.contextText = Me.savedContextText
            Me.contextRef = Me.savedContextRef


        End Sub

        ''' <summary>
        ''' Empties the error list only; the logged flags, context and timers keep their values.
        ''' </summary>
        Public Sub ClearErrors()
            Me.EnsureErrors()

            If Not Me.Errors Is Nothing Then
                Me.Errors.Clear()

            End If


        End Sub

        Public Sub StartSummary()
            ' Set before the note so that this stage entry writes the finish line with total
            ' execution time.
            Me.finishing = True
            Me.WriteNote(Localization.LocalizedStrings.LogFinished(), 0)
        End Sub


    End Class

End Namespace

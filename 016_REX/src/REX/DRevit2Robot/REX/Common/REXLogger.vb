Option Compare Text

Imports Autodesk.REX.Common


Namespace REX.DRevit2Robot.REX.Common
''' <summary>
''' Class used to write messages to Windows log -> Event Viewer -> Applications (and services)
'''
''' User should setup logger before writing, basic setup is:
''' MyLogger = logger.GetInstance()
''' MyLogger.Setup("SRC").
''' 
''' then writing is made by calling ie.:
'''            MyLogger.Log(REXLogger.Level.lvERROR, "Failed to load data file", ex)
'''            MyLogger.Log("Some message")
'''            MyLogger.Log(REXLogger.Level.lvWARNING, "Warning message") etc
'''
''' Messages are written into Event Viewer under the "Autodesk REX" log, prefixed with "AREX." and the SRC parameter given to Setup().
''' </summary>
''' <remarks></remarks>
Public Class REXLogger
    ' Predefined log groups (names) for different modules
    Public Const LOG_REX As String = "AREX"
    Public Const LOG_REVIT As String = "Revit"
    Public Const LOG_ENGINE As String = "Engine"

    ''' <summary>
    ''' Defines verbosity of logger in which we want to see messages
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Level
        ''' <summary>
        ''' Order matters: values run from 0 (lvOFF) to 6 (lvDEBUG) and InternalLog compares them as
        ''' numbers, so a lower value means a more severe message. Inserting or reordering members
        ''' changes what gets filtered.
        ''' </summary>
        lvOFF
        lvCRITICAL
        lvERROR
        lvWARNING
        lvNOTICE
        lvLOG
        lvDEBUG
    End Enum

    ''' <summary>
    ''' Define category of log entry. This just adds additional information to Log entries in Event Viewer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum LogCategory
        ''' <summary>
        ''' Cast to Short and written as the event category number: NORMAL is 0 and CRITICAL is 1.
        ''' </summary>
        NORMAL
        CRITICAL
    End Enum

    ' Logger attributes / settings
    Private _level As Level                                         ' defines verbosity level
    Private _format As String                                       ' defines format of log message
    Private _filename As String = ""                                ' if logging should be to file
    ''' <summary>
    ''' Filled by Init with a tag for every level except lvOFF.
    ''' </summary>
    Protected levMap As Dictionary(Of Level, String)                ' level tags used in log messages

    ' needed for eventlog
    Dim EventLogSource As String = "Autodesk REX"       ' eventlog source
    ''' <summary>
    ''' Empty until SetEventLogStuff runs. logToEventLog fills it on first use if Setup was never
    ''' called.
    ''' </summary>
    Dim EventViewerSubkey As String = ""                ' eventlog - defines subkey in eventlog

    ''' <summary>
    ''' Verbosity level for log
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogLevel() As Level
        Get
            Return _level
        End Get
        Set(ByVal value As Level)
            _level = value
        End Set
    End Property

    ''' <summary>
    ''' Log message format. Can contain placeholders like {date}, {time}, {level}, {message}
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Format() As String
        Get
            Return _format
        End Get
        Set(ByVal value As String)
            _format = value
        End Set
    End Property

    ''' <summary>
    ''' Creates / Returns logger instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInstance() As REXLogger
        ' Static locals in a non-Shared method belong to the object they are called on. Each
        ' REXLogger object therefore keeps its own cached instance, created and initialized on the
        ' first call.
        Static instance As REXLogger = Nothing
        Static initialized As Boolean = False
        If Not initialized Then
            instance = New REXLogger
            instance.Init()
            initialized = True
        End If
        Return instance
    End Function

    ''' <summary>
    ''' Setup logger. This should be called once before writing messages to log.
    ''' </summary>
    ''' <param name="src"></param>
    ''' <remarks></remarks>
    Public Sub Setup(ByVal src As String)
        ' Every Setup runs Init again, so level and format go back to lvERROR and the default
        ' format unless the overload sets them. A filename from an earlier Setup stays in effect,
        ' and the trace buffer is left as it is.
        GetInstance().Init()
        GetInstance().SetEventLogStuff(src)
    End Sub

    ''' <summary>
    ''' Setup logger. Mainly used for writing log into separate file, in addition to Event Viewer
    ''' </summary>
    ''' <param name="src"></param>
    ''' <param name="filename"></param>
    ''' <remarks></remarks>
    Public Sub Setup(ByVal src As String, ByVal filename As String)
        GetInstance().Init()
        GetInstance()._filename = filename
        GetInstance().SetEventLogStuff(src)
    End Sub

    ''' <summary>
    ''' Setup logger. Mainly used for writing log into separate file, in addition to Event Viewer
    ''' </summary>
    ''' <param name="src"></param>
    ''' <param name="filename"></param>
    ''' <param name="format">Syntax for message, which we want to log. This can be set: "{date} {time} - {message}"</param>
    ''' <remarks></remarks>
    Public Sub Setup(ByVal src As String, ByVal filename As String, ByVal format As String)
        GetInstance().Init()
        GetInstance()._filename = filename
        GetInstance().Format = format
        GetInstance().SetEventLogStuff(src)
    End Sub

    ''' <summary>
    ''' Setup logger. Mainly used for writing log into separate file, in addition to Event Viewer
    ''' </summary>
    ''' <param name="src"></param>
    ''' <param name="filename"></param>
    ''' <param name="format">Syntax for message, which we want to log. This can be set: "{date} {time} - {message}"</param>
    ''' <param name="level">Level which must be set (or higher) to write messages to log</param>
    ''' <remarks></remarks>
    Public Sub Setup(ByVal src As String, ByVal filename As String, ByVal format As String, ByVal level As Level)
        GetInstance().Init()
        GetInstance()._filename = filename
        GetInstance().Format = format
        GetInstance().LogLevel = level
        GetInstance().SetEventLogStuff(src)
    End Sub

    ''' <summary>
    ''' Setups actual log source
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub SetEventLogStuff(ByVal a As String)
        ' An empty source falls back to the executing assembly name. For example, "SRC" gives the
        ' subkey "AREX.SRC".
        If a = "" Then a = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        EventViewerSubkey = LOG_REX & "." & a
    End Sub

    ''' <summary>
    ''' Init logger attributes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        ' With the default verbosity, file output gets only lvCRITICAL and lvERROR (and lvOFF)
        ' messages.
        LogLevel = Level.lvERROR

        levMap = New Dictionary(Of Level, String)
        levMap(Level.lvDEBUG) = "[D]"
        levMap(Level.lvLOG) = "[L]"
        levMap(Level.lvNOTICE) = "[N]"
        levMap(Level.lvWARNING) = "[W]"
        levMap(Level.lvERROR) = "[E]"
        levMap(Level.lvCRITICAL) = "[C]"

        Format = "{date} {time} - {level} - {message}"
    End Sub

    ''' <summary>
    ''' Logs message to event log with the current log level.
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Private Sub BaseLog(ByVal msg As String)
        ' The message takes the current verbosity as its own level, so it always passes the file
        ' check. It reaches the event log only while LogLevel is 4 (lvNOTICE) or lower, which
        ' includes the default lvERROR.
        InternalLog(_level, msg, LogCategory.NORMAL)
    End Sub

    ''' <summary>
    ''' Logs message to event log if specified log level is higher or equal.
    ''' </summary>
    ''' <param name="l"></param>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub InternalLog(ByVal l As Level, ByVal message As String, ByVal cat As LogCategory)

        ' Any exception ends here without a trace. Logging never throws to the caller, and a
        ' failure while preparing the event log does not skip the file line for that message.
        Try
            ' 4 is lvNOTICE. The event log ignores LogLevel: every message from lvOFF to lvNOTICE
            ' is written there before the verbosity check, and lvLOG and lvDEBUG never are.
            If l <= 4 Then ' Notice and higher
                Try
                    logToEventLog(l, message, cat)
                Catch
                    'just forget about it
                End Try
            End If
            ' LogLevel only gates the file output below.
            If l > LogLevel Then
                Return
            End If

            If _filename = "" Then
                Exit Sub
            End If

            Dim fmt As String = Format
            ' The short date and time strings follow the current culture.
            Dim dateStr As String = DateTime.Now.ToShortDateString()
            Dim timeStr As String = DateTime.Now.ToShortTimeString()

            'replace all occurences of date, time and message
            fmt = fmt.Replace("{date}", dateStr)
            fmt = fmt.Replace("{time}", timeStr)
            fmt = fmt.Replace("{level}", levMap(l))
            ' {message} is substituted last, so placeholder text inside the message itself is
            ' written literally.
            fmt = fmt.Replace("{message}", message)

            Dim sw As System.IO.StreamWriter
            ' The file is opened and closed for every line, so each message is flushed before the
            ' next one is written.
            If Not System.IO.File.Exists(_filename) Then
                sw = System.IO.File.CreateText(_filename)
            Else
                sw = System.IO.File.AppendText(_filename)
            End If
            Try
                sw.WriteLine(fmt)
            Finally
                sw.Close()
            End Try
        Catch
            'just forget about it
        End Try
    End Sub

#Region "Implementation using eventLog"
    ''' <summary>
    ''' Log to event Log.
    ''' </summary>
    ''' <param name="l"></param>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Protected Sub logToEventLog(ByVal l As Level, ByVal message As String, ByVal cat As LogCategory)
        Dim EventType As EventLogEntryType
        Dim EventLogCategory As LogCategory

        Using log As New EventLog

        'If the EventViewerSubKey is not yet set - set it now to empty string so that base part of event log subkey is used
        If EventViewerSubkey = "" Then SetEventLogStuff("")

        'Check if eventlog subkey exists in registry and if not - create it now
        If Not System.Diagnostics.EventLog.Exists(EventLogSource) And Not System.Diagnostics.EventLog.Exists(EventViewerSubkey) Then

            ' Registration happens only when neither a log named "Autodesk REX" nor one named
            ' after the subkey exists. Creating an event source needs administrative rights; if it
            ' throws, InternalLog's Catch swallows it.
            Dim log_creation As System.Diagnostics.EventSourceCreationData = New EventSourceCreationData(EventViewerSubkey, EventLogSource)

            'set overflow policy of log now, with overwrite of old records
            System.Diagnostics.EventLog.CreateEventSource(log_creation)
            log.Log = EventLogSource
            log.ModifyOverflowPolicy(OverflowAction.OverwriteOlder, 1)
        End If

        log.Source = EventViewerSubkey

        'Set even viewer (registry) key, where to store info about us. 
        'All messages from our logger are then stored in this key under Applications and services logs in event viewer
        log.Log = EventLogSource

        ' Information is the default and covers lvNOTICE and lvOFF. lvLOG and lvDEBUG never reach
        ' this method.
        EventType = EventLogEntryType.Information
        EventLogCategory = cat
        Select Case l
            Case Level.lvWARNING
                EventType = EventLogEntryType.Warning
            Case Level.lvNOTICE
                EventType = EventLogEntryType.Information
            Case Level.lvERROR
                EventType = EventLogEntryType.Error
            Case Level.lvCRITICAL
                EventType = EventLogEntryType.Error
                ' Only lvCRITICAL overrides the category passed by the caller.
                EventLogCategory = LogCategory.CRITICAL
        End Select

        Try
            Dim category As Short = CShort(EventLogCategory)
            ' The source is the subkey, and the message repeats it as a prefix, e.g.
            ' "AREX.SRC - Failed to load data file". The event ID is always 0.
            Dim formatedMessage As String = EventViewerSubkey & " - " & message
            log.WriteEntry(formatedMessage, EventType, 0, category)
        Catch
            'just forget about it
        End Try
        End Using
    End Sub
#End Region

#Region "Exception Formating"
    ''' <summary>
    ''' Formats Exception and adds full trace
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FormatException(ByVal ex As Exception) As String

        ' Add trace to exception formatting
        Dim s As String = FormatTrace()
        ' The trace block is appended only when entries exist, and it starts with a line break.
        Dim sSeparator As String = ""
        If Len(s) > 0 Then
            sSeparator = "; "
        End If
        ' ex must not be Nothing. The Log overloads build this string before InternalLog's Try, so
        ' an exception here reaches the caller.
        Return ex.Message & "; StackTrace: " & ex.StackTrace & sSeparator & s
    End Function
#End Region

#Region "Generic Log Functions and Interface"

#Region "Short version - Without specifying logging level"
    ''' <summary>
    ''' Writes message into event log, with the current log level
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal msg As String)
        ' Routes to GetInstance(), whose settings are used rather than those of the object Log is
        ' called on.
        GetInstance().BaseLog(msg)
    End Sub

    ''' <summary>
    ''' Writes message into event log, with the current log level. Also writes additional information about exception.
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal msg As String, ByVal ex As System.Exception)
        GetInstance().BaseLog(msg & ": " & FormatException(ex))
    End Sub
#End Region

#Region "Shorter version - Without specifying logCategory"
    ''' <summary>
    ''' Writes message into event log, choosing specified log level. If level is too low - message is not written into event log.
    ''' </summary>
    ''' <param name="l"></param>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal l As Level, ByVal msg As String)
        GetInstance().InternalLog(l, msg, LogCategory.NORMAL)
    End Sub

    ''' <summary>
    ''' Writes message into event log, choosing specified log level and logCategory. If level is too low - message is not written into event log.
    ''' </summary>
    ''' <param name="l"></param>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal l As Level, ByVal msg As String, ByVal cat As LogCategory)
        GetInstance().InternalLog(l, msg, cat)
    End Sub
#End Region

#Region "Another shorter version - With exception"
    ''' <summary>
    ''' Writes message into event log, choosing specified log level. Also writes additional information about exception.
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal l As Level, ByVal msg As String, ByVal ex As System.Exception)
        GetInstance().InternalLog(l, msg & ": " & FormatException(ex), LogCategory.NORMAL)
    End Sub

    ''' <summary>
    ''' Writes message into event log, choosing specified log level and logCategory. Also writes additional information about exception.
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal l As Level, ByVal msg As String, ByVal ex As System.Exception, ByVal cat As LogCategory)
        GetInstance().InternalLog(l, msg & ": " & FormatException(ex), cat)
    End Sub

#End Region
#End Region

#Region "Trace Functions"
    ''' <summary>
    ''' Initializes circular tracing
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitTrace()
        ' mTraceIgnore starts True, so the buffer is allocated and counters reset on the first
        ' trace entry only.
        If mTraceIgnore Then
            mTraceCount = 0
            mTraceIgnore = False
            TraceSetup()
        End If
    End Sub

    ''' <summary>
    ''' Sets up trace array.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TraceSetup()
        ' Allocates TraceLimit + 1 slots, but only 0 to TraceLimit − 1 are used because the index
        ' wraps at TraceLimit. Resetting the count discards earlier entries even though Preserve
        ' keeps their strings.
        ReDim Preserve mTrace(mintTraceLimit)
        mTraceIndex = 0
        mTraceCount = 0
    End Sub

    Private Const DefaultTraceLimit As Integer = 100
    Private mTraceIgnore As Boolean = True
    Private mintTraceLimit As Integer = DefaultTraceLimit
    Private mTraceIndex As Integer
    Private mTraceCount As Integer
    Private mTrace() As String

    ''' <summary>
    ''' Gets or sets trace limit. The default is 100.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TraceLimit() As Object
        Get
            Return mintTraceLimit
        End Get
        Set(ByVal Value As Object)
            ' Zero, negative or unchanged values are ignored, and Object is compared by late
            ' binding. Any accepted change clears the recorded trace.
            If Value > 0 And Value <> mintTraceLimit Then
                mintTraceLimit = CInt(Value)
                TraceSetup()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a trace entry
    ''' </summary>
    ''' <param name="strName"></param>
    ''' <remarks></remarks>
    Private Sub InternalTrace(ByVal strName As String)
        InitTrace()
        mTrace(mTraceIndex) = strName
        mTraceIndex += 1
        ' Circular buffer: after TraceLimit entries the oldest slot is overwritten and mTraceCount
        ' stays at TraceLimit.
        If mTraceIndex >= TraceLimit Then
            mTraceIndex = 0
        End If
        If mTraceCount < TraceLimit Then
            mTraceCount = mTraceCount + 1
        End If
    End Sub

    ''' <summary>
    ''' Formats trace entries
    ''' </summary>
    ''' <param name="intIndex"></param>
    ''' <param name="intLength"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FormatLength(ByVal intIndex As Integer, ByVal intLength As Integer) As String
        Dim strRet As String
        Dim strNumber As String
        Dim intNumberLength As Integer
        Dim i As Integer

        ' Str$ puts a leading space before positive numbers, which Trim$ removes. The number is
        ' left-padded to intLength and never cut, e.g. (3, 5) gives "    3".
        strNumber = Trim$(Str$(intIndex))
        intNumberLength = Len(strNumber)

        For i = 1 To intLength - intNumberLength
            strRet = strRet & " "
        Next

        strRet = strRet & strNumber

        Return strRet
    End Function

    ''' <summary>
    ''' Formats trace for exception
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildTrace() As String
        Dim strRet As String = ""
        Dim i As Integer
        Dim j As Integer

        If mTraceCount > 0 Then
            ' Lines are separated by vbCr only.
            strRet = vbCr & "Trace:" & vbCr
            i = mTraceIndex

            ' Walks back from the newest entry. With entries a, b, c the output lines are "    3:
            ' c", "    2: b", "    1: a".
            For j = mTraceCount To 1 Step -1
                i -= 1
                If i < 0 Then
                    ' Wraps to the last used slot, TraceLimit − 1.
                    i = CInt(TraceLimit - 1)
                End If
                strRet = strRet & FormatLength(j, 5) & ": " & mTrace(i) & vbCr
            Next
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Adds a trace entry
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub Trace(ByVal msg As String)
        GetInstance().InternalTrace(msg)
    End Sub

    ''' <summary>
    ''' Returns trace string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FormatTrace() As String
        Return GetInstance().BuildTrace()
    End Function
#End Region

End Class
End Namespace

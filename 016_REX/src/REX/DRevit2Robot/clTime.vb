' Captures a moment in time and formats it, as well as elapsed time spans, as text.
Option Compare Text
Option Explicit On

Namespace REX.DRevit2Robot
Public Class clTime

   Public time As Date
'----------------------------------------------
Public Sub New()
   ' The time is captured at construction. Call Now again to refresh it.
   Now()
End Sub
Public Sub Now()
   time = Date.Now
End Sub
''' <summary>
''' Year, month and day are not zero-padded, so a month of 3 prints as 3.
''' </summary>
Public Function FormattedDateTime() As String
   Dim retval As String
   retval = Trim(Str(time.Year)) & "-" & Trim(Str(time.Month)) & "-" & Trim(Str(time.Day)) & " " & FormattedTime()
   Return retval
End Function
''' <summary>
''' Hours are not padded while minutes and seconds are, giving for example 9:05:03.
''' </summary>
Public Function FormattedTime() As String
   Dim retval As String = ""
   Dim buf As String

   buf = Trim(Str(time.Hour))
   retval = retval & buf & ":"
   buf = Trim(Str(time.Minute))
   If buf.Length < 2 Then
      buf = "0" & buf
   End If
   retval = retval & buf & ":"
   buf = Trim(Str(time.Second))
   If buf.Length < 2 Then
      buf = "0" & buf
   End If
   retval = retval & buf
   Return retval
End Function
''' <summary>
''' Builds the text from seconds upward and picks the localized units label for the largest part
''' shown. For example, 1 h 2 min 5 s gives "1:02:05" with the hour label, and 45 s gives "45" with
''' the seconds label. Hours is the TimeSpan hour component (0 to 23), so whole days are not shown.
''' </summary>
Public Function FormattedTimeSpan(ByRef dt As TimeSpan) As String
   Dim retval As String = ""
   Dim buf As String
   Dim units As String = ""

   buf = Trim(Str(dt.Seconds))
   If (dt.Minutes > 0 Or dt.Hours > 0) AndAlso (buf.Length < 2) Then
      buf = "0" & buf
   End If
   retval = retval & buf
   units = Localization.LocalizedStrings.LogDTSecs()
   If (dt.Minutes > 0 Or dt.Hours > 0) Then
      buf = Trim(Str(dt.Minutes))
      If (dt.Hours > 0) AndAlso (buf.Length < 2) Then
         buf = "0" & buf
      End If
      retval = buf & ":" & retval
      units = Localization.LocalizedStrings.LogDTMinSecs()
   End If
   If dt.Hours > 0 Then
      buf = Trim(Str(dt.Hours))
      retval = buf & ":" & retval
      units = Localization.LocalizedStrings.LogDTHourMinSecs()
   End If
   retval = retval & " " & units
   Return retval
End Function
End Class
End Namespace

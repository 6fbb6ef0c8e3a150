' String helpers for removing spaces, collapsing repeated spaces and zero-padding numbers.
Option Compare Text
Option Explicit On
Imports System.Runtime.InteropServices


Namespace REX.DRevit2Robot
<ProgId("clStringUtl_NET.clStringUtl")>
Public Class clStringUtl

   ''' <summary>
   ''' Drops every space character but keeps tabs and other whitespace.
   ''' </summary>
   Public Function NoSpaces(ByVal s As String) As String
      Dim i As Integer
      Dim retval As String = ""
      For i = 1 To Len(s)
         Dim ss As String = Mid(s, i, 1)
         If ss <> " " Then
            retval = retval & ss
         End If
      Next
      Return retval
   End Function

   ''' <summary>
   ''' Each pass deletes one space from the first pair found and repeats until none is left. For
   ''' example, "a   b" becomes "a  b" and then "a b".
   ''' </summary>
   Public Function NoDoubleSpaces(ByVal s As String) As String
      Dim w As String = s
      Dim c As Integer
      Dim retval As String

      Do
         c = InStr(1, w, "  ", vbTextCompare)
         If c >= 1 Then
            w = Left(w, c) & Right(w, Len(w) - c - 1)
         End If
      Loop While c >= 1
      retval = w
      Return retval
   End Function

   ''' <summary>
   ''' Str adds a leading space for non-negative numbers, which Trim removes. Zeros are then
   ''' prefixed up to the width, so 7 with width 3 gives "007", while longer numbers are left as
   ''' they are.
   ''' </summary>
   Public Function FormatIndex(ByVal index As Integer, ByVal MinDecimalPositions As Integer) As String
      Dim retval As String

      retval = Trim(Str(index))
      While Len(retval) < MinDecimalPositions
         retval = "0" & retval
      End While
      Return retval
   End Function

End Class
End Namespace

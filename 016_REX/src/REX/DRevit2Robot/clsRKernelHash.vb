' Turns a text and a numeric key index into a decimal number string. The decimal digits of key_idx
' pick entries of the Key table. The digits of those entries drive a walk over txt that collects
' characters into pas. The hash then sums terms built from each collected character's code
' distance to the first character of txt.
Option Compare Text
Option Explicit On

Namespace REX.DRevit2Robot
Public Class clsRKernelHash


   ''' <summary>
   ''' Refilled by SetHashKey on every Hash call. Only indexes 0 to 9 can be selected by a digit.
   ''' </summary>
   Private Key(10) As Long

   Private Sub SetHashKey()

      Key(0) = 0
      Key(1) = 0
      Key(2) = 0
      Key(3) = 0
      Key(4) = 0
      Key(5) = 0
      Key(6) = 0
      Key(7) = 0
      Key(8) = 0
      Key(9) = 0

   End Sub


   Public Function Hash(ByVal key_idx As Long, ByVal txt As String) As String

      Call SetHashKey()

      Dim keyidx As String

      ' A minus sign from a negative key_idx reads as index 0, since Val("-") is 0.
      keyidx = Format(key_idx)


      Dim keystr As String
      Dim pas As String
      Dim [char] As String
      Dim char1 As String
      Dim keyval() As Long
      Dim v As Long
      Dim i As Long
      Dim shift As Long
      Dim hashvalue As Long
      Dim hash2 As String
      Dim idx As Long


      keystr = ""
      For i = 1 To Len(keyidx)
         [char] = Mid(keyidx, i, 1)
         idx = Val([char])
         keystr = keystr & Format(Key(idx))
      Next i

      ReDim keyval(Len(keystr))
      For i = 1 To Len(keystr)
         keyval(i - 1) = Val(Mid(keystr, i, 1))
      Next i

      pas = ""

      v = 0
      ' txt must not be empty, because each position is taken Mod Len(txt). Each position depends
      ' on all key digits so far and on the previous position, and always lies within txt.
      For i = 0 To Len(keystr) - 1
         shift = 1
         For idx = 0 To i
            ' Mod binds tighter than +, so this adds (shift * keyval(idx)) Mod Len(txt) to shift.
            shift = shift + shift * keyval(idx) Mod Len(txt)
         Next idx
         shift = shift + v
         v = Math.Abs(shift) Mod Len(txt)
         pas = pas & Mid(txt, v + 1, 1)
      Next i
      char1 = Mid(txt, 1, 1)
      hashvalue = 11
      For i = 1 To Len(pas)
         [char] = Mid(pas, i, 1)
         v = Asc([char]) - Asc(char1)
         v = Math.Abs(v)
         ' Starts from 11 and adds v^3 + Len(txt)*v^2 + Len(pas)*v for each character, where v is
         ' the absolute code difference from the first character of txt.
         hashvalue = hashvalue + v * v * v + Len(txt) * v * v + Len(pas) * v
      Next i

      hash2 = Format(hashvalue)

      Return hash2

   End Function
End Class
End Namespace

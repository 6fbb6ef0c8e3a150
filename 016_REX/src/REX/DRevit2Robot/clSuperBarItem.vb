' Holds one numbered item with a unique id, a label text and a list of integer element ids, and
' serialises it into a shared text archive. Store appends one record of the form "Number
' UniqueId>Labels<id1,id2,...|". Retrieve reads one record starting at pos and moves pos past it.
' This lets several items be stored into one string and read back in the same order.
Option Compare Text
Option Explicit On

Namespace REX.DRevit2Robot
Public Class clSuperBarItem
   Public Number As Integer
   Public UniqueId As Integer
   Public Labels As String
   ''' <summary>
   ''' VB Collection, indexed from 1.
   ''' </summary>
   Public ElementIds As New Collection

   ''' <summary>
   ''' Example: Number 3, UniqueId 12, Labels "A" and ids 5 and 7 append "3 12&gt;A&lt;5,7|". Labels
   ''' must not contain "&lt;", because Retrieve takes the first "&lt;" after "&gt;" as the end of
   ''' the labels.
   ''' </summary>
   Public Sub Store(ByRef archive As String)
      Dim i As Integer
      archive = archive & Trim(Str(Number))
      archive = archive & " "
      archive = archive & Trim(Str(UniqueId))
      archive = archive & ">"
      archive = archive & Labels
      archive = archive & "<"
      For i = 1 To ElementIds.Count
         archive = archive & Trim(Str(ElementIds(i)))
         If i < ElementIds.Count Then
            archive = archive & ","
         End If
      Next
      archive = archive & "|"
   End Sub

   ''' <summary>
   ''' Returns True and advances pos only when all four delimiters are found and the number parses
   ''' above zero. Otherwise pos is unchanged and False is returned, though Number may already have
   ''' been overwritten. Val stops at the first non-numeric character.
   ''' </summary>
   Public Function Retrieve(ByRef archive As String, ByRef pos As Integer, ByVal version As Integer) As Boolean
      Dim retval As Boolean = False
      Dim posa As Integer
      Dim posb As Integer
      Dim curnumber As String
      Dim curuniqueid As String
      Dim curlabels As String
      Dim eltids As String
      Dim output As String
      Dim ndone As Integer
      Dim done As Boolean
      Dim curElementId As Integer
      Dim elementid As Integer

      posa = pos
      posb = pos
      posb = InStr(posa, archive, " ", vbTextCompare)
      If posb > 0 Then
         curnumber = Mid(archive, posa, posb - posa)
         posa = posb + 1
         posb = InStr(posa, archive, ">", vbTextCompare)
         If posb > 0 Then
            curuniqueid = Mid(archive, posa, posb - posa)
            posa = posb + 1
            posb = InStr(posa, archive, "<", vbTextCompare)
            If posb > 0 Then
               curlabels = Mid(archive, posa, posb - posa)
               posa = posb + 1

               posb = InStr(posa, archive, "|", vbTextCompare)
               If posb > 0 Then
                  eltids = Mid(archive, posa, posb - posa)
                  ndone = posb + 1

                  '-- convert prs elements
                  Number = Val(curnumber)
                  If Number > 0 Then

                     UniqueId = Val(curuniqueid)
                     Labels = curlabels

                     ' The last segment is always added, even when empty. An empty id list, as
                     ' Store writes for an empty collection, therefore comes back as a single id
                     ' 0.
                     posa = 1
                     done = False
                     ElementIds.Clear()
                     While Not done
                        posb = InStr(posa, eltids, ",", vbTextCompare)
                        If posb <= 0 Then
                           posb = Len(eltids) + 1
                           done = True
                        End If
                        output = Mid(eltids, posa, posb - posa)
                        curElementId = Val(output)
                        elementid = curElementId
                        ElementIds.Add(elementid)
                        posa = posb + 1
                     End While
                     pos = ndone
                     retval = True
                  End If
               End If
            End If
         End If
      End If
      Return retval
   End Function
End Class
End Namespace

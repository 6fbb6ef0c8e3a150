Namespace REX.DRevit2Robot
    Partial Public Class clRevitLoads
        ''' <summary>
        ''' Appends the ids in their order, space separated.
        ''' </summary>
        Public Sub Store(ByRef archive As String)
            Dim id As Object
            For Each id In mUniqueIdList
                ' The space goes in only after existing text, so ids 5 and 9 appended to an empty
                ' archive give "5 9".
                If Len(archive) > 0 Then archive = archive & " "
                ' Trim drops the leading blank that Str puts before a non-negative number.
                archive = archive & Trim(Str(id))
            Next
        End Sub
        Public Sub Retrieve(ByVal archive As String)
            If archive Is Nothing Then Exit Sub
            ' Repeated spaces yield no empty entries.
            For Each idText As String In archive.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' Val reads leading digits, so text that starts with no number is added as 0.
                Add(CInt(Val(idText)))
            Next
        End Sub
    End Class
End Namespace

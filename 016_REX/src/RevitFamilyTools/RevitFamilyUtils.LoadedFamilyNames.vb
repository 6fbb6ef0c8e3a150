' Keeps a module-wide, growing array of family names that failed to resolve, with
' LoadedFamilyNameCount counting the slots in use. Option Compare Text makes the name comparisons
' here case-insensitive.
Option Compare Text
Namespace RevitFamilyTools
Partial Module RevitFamilyUtils
    ''' <summary>
    ''' After each add the array is resized to index LoadedFamilyNameCount, so it always has one
    ''' spare empty slot past the last entry.
    ''' </summary>
    Public LoadedFamilyNames() As String
    ''' <summary>
    ''' Starts at 0 and only grows; removing an entry does not lower it.
    ''' </summary>
    Public LoadedFamilyNameCount As Integer

    ''' <summary>
    ''' PropName is normalized before comparing. AddLoadedFamilyName stores PropName unchanged, so
    ''' each stored entry is normalized the same way when compared.
    ''' </summary>
    Public Sub RemoveLoadedFamilyName(ByVal PropName As String, Optional ByVal PropNumberId As Long = 0)
        Dim irunJ As Integer
        Dim PropFullName As String
        Dim cStringUtl As New REX.DRevit2Robot.clStringUtl
        PropFullName = UCase(cStringUtl.NoSpaces(PropName))
        ' The id prefix follows AddLoadedFamilyName's "id name" format. Str gives " 12" for 12,
        ' and Trim drops the leading space.
        If PropNumberId <> 0 Then
            PropFullName = Trim(Str(PropNumberId)) + " " + PropFullName
        End If
        For irunJ = 0 To LoadedFamilyNameCount - 1
            If UCase(cStringUtl.NoSpaces(LoadedFamilyNames(irunJ))) = cStringUtl.NoSpaces(PropFullName) Then
                ' Every matching slot, duplicates included, is blanked rather than removed, so
                ' later indexes and the count do not shift.
                LoadedFamilyNames(irunJ) = ""
            End If
        Next irunJ

    End Sub
    ''' <summary>
    ''' Appends one entry; a non-zero id is stored as a prefix, for example id 5 with name "HEA200"
    ''' becomes "5 HEA200".
    ''' </summary>
    Public Sub AddLoadedFamilyName(ByVal PropName As String, Optional ByVal PropNumberId As Long = 0)
        LoadedFamilyNameCount = LoadedFamilyNameCount + 1
        ReDim Preserve LoadedFamilyNames(LoadedFamilyNameCount)
        If PropNumberId <> 0 Then
            LoadedFamilyNames(LoadedFamilyNameCount - 1) = Trim(Str(PropNumberId)) + " " + PropName
        Else
            LoadedFamilyNames(LoadedFamilyNameCount - 1) = PropName
        End If
    End Sub

End Module
End Namespace

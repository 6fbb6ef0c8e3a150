' Builds a capped index mapping absolute file paths to base names, plus a separate name
' collection. AddFile resolves both names through the shared filesystem object and passes them to
' RegisterFile, which stores an entry only while the lookup holds fewer than MaxFiles and
' otherwise sets LimitReached.
Option Compare Text

Namespace FileIndexing
    Friend Class FileIndexer
        Public MaxFiles As Integer = 6000
        Public FileCount As Integer = 0
        Public Files As KeyedCollections.LookupCollection = New KeyedCollections.LookupCollection()
        Public NameIndex As Collection = New Collection()
        Public LimitReached As Boolean = False
        Shared Sub New()

        End Sub
        Public Sub AddFile(ByVal fname As String)
            Dim baseName As String
            Dim fullName As String = CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).GetAbsolutePathName(fname)
            baseName = CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).GetBaseName(fname)
            RegisterFile(baseName, fullName)
        End Sub
        Public Sub RegisterFile(ByVal sdescription As String, ByVal fullfname As String)
            ' This is counted before the cap check, so FileCount can exceed the number of stored
            ' entries.
            FileCount += 1
            If Files.GetCollections().Count < MaxFiles Then
                Files.AddItem(fullfname, sdescription)
            Else
                LimitReached = True
            End If
        End Sub
        Public Sub IndexName(ByVal ss As String)
            ' The name is both item and key, so adding the same name twice raises an error.
            NameIndex.Add(ss, ss, vbNullString, vbNullString)
        End Sub
    End Class
End Namespace

Option Compare Text

Namespace FileChecks
''' <summary>
''' Files and folders for the exchange: the scripting runtime's file system object, file names,
''' and the search of the host's family libraries, whose family files are indexed by name on the
''' first search.
''' </summary>
Module FilePathHelper

    Private fileSystem As Scripting.IFileSystem3 = Nothing
    Private familyIndex As FileIndexing.FileIndexer = Nothing
    Private catalogIndex As FileIndexing.FileIndexer = Nothing

    ''' <summary>
    ''' A new file system object of the scripting runtime.
    ''' </summary>
    Public Function CreateFileSystem() As Scripting.IFileSystem3
        Return CType(CreateObject("Scripting.FileSystemObject"), Scripting.IFileSystem3)
    End Function

    ''' <summary>
    ''' The one file system object that the module shares.
    ''' </summary>
    Public Function GetFileSystem() As Scripting.IFileSystem3
        If fileSystem Is Nothing Then fileSystem = CreateFileSystem()
        Return fileSystem
    End Function

    Public Function FileExists(ByVal path As String) As Boolean
        If path Is Nothing OrElse Trim(path) = "" Then Return False
        Return GetFileSystem().FileExists(path)
    End Function

    ''' <summary>
    ''' The path without its extension: "C:\a\Model.rvt" gives "C:\a\Model".
    ''' </summary>
    Public Function Filename(ByVal path As String) As String
        If path Is Nothing Then Return ""
        Dim folder As String = System.IO.Path.GetDirectoryName(path)
        Dim name As String = System.IO.Path.GetFileNameWithoutExtension(path)
        If String.IsNullOrEmpty(folder) Then Return name
        Return System.IO.Path.Combine(folder, name)
    End Function

    ''' <summary>
    ''' The path with every character that a file name cannot hold, in its last part, put as "_".
    ''' </summary>
    Public Function NormalizePath(ByVal path As String) As String
        If path Is Nothing Then Return ""
        Dim cut As Integer = Math.Max(path.LastIndexOf("\"c), path.LastIndexOf("/"c))
        Dim folder As String = path.Substring(0, cut + 1)
        Dim name As String = path.Substring(cut + 1)
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        Return folder & Trim(name)
    End Function

    ''' <summary>
    ''' The indexers that the family search fills: the first with the family files (.rfa), the
    ''' second with the type catalogs (.txt) beside them.
    ''' </summary>
    Public Sub InitializeLibraries(ByVal primary As FileIndexing.FileIndexer, ByVal secondary As FileIndexing.FileIndexer)
        familyIndex = primary
        catalogIndex = secondary
    End Sub

    ''' <summary>
    ''' The full path of the family file of that name under the folder and its subfolders; "" when
    ''' there is none. With useIndex every family file and type catalog met is indexed (file name
    ''' to its folder), so that later searches read the index instead of the disk.
    ''' </summary>
    Public Function FindFamilyFile(ByVal folder As String, ByVal familyFileName As String, ByVal useIndex As Boolean) As String
        Dim found As String = ""
        If folder Is Nothing OrElse Not System.IO.Directory.Exists(folder) Then Return ""
        Dim files() As String
        Try
            files = System.IO.Directory.GetFiles(folder, "*.*", System.IO.SearchOption.AllDirectories)
        Catch ex As System.Exception
            ' A folder that cannot be read holds no family for the search.
            Return ""
        End Try
        For Each file As String In files
            Dim name As String = System.IO.Path.GetFileName(file)
            Dim extension As String = System.IO.Path.GetExtension(file).ToLowerInvariant()
            If useIndex Then
                ' RegisterFile keys the index by its second argument: the file name, holding its folder.
                If extension = ".rfa" AndAlso familyIndex IsNot Nothing Then familyIndex.RegisterFile(System.IO.Path.GetDirectoryName(file), name)
                If extension = ".txt" AndAlso catalogIndex IsNot Nothing Then catalogIndex.RegisterFile(System.IO.Path.GetDirectoryName(file), name)
            End If
            If found = "" AndAlso extension = ".rfa" AndAlso String.Equals(name, familyFileName, StringComparison.OrdinalIgnoreCase) Then
                found = file
                If Not useIndex Then Exit For
            End If
        Next
        Return found
    End Function

End Module
End Namespace

Option Compare Text

Imports syspathsLib
Namespace SyspathsSetup
Partial Module SyspathsBootstrap

    ''' <summary>
    ''' The product name that InitializeSyspaths registers for this version text (the part before
    ''' the second dot, or "18.03" for a text with fewer than three dots).
    ''' </summary>
    Function GetProductName(ByVal pr_offset As SYSNProductEnum, ByVal MultiVersCNFGR1 As String, ByVal vers As String) As String
        Dim productName As String = ""
        Dim productVersion As String = ""
        Dim majorVersion As Long = 0
        ParseVersion(productName, productVersion, majorVersion, vers)
        Return productName
    End Function

End Module
End Namespace

' Sets up the shared syspaths service once and configures its REP proxy for a product. The steps
' run in a fixed order: InitProductByEnum, then SetRegistryPath, then InitProductVersion with
' values parsed from the version text, then Init. Any failure clears both SysnService and RepProxy
' and rethrows. GetProfessionalProductName appends "Prof" to a non-empty product name.
Option Compare Text

Imports syspathsLib
Namespace SyspathsSetup
Partial Module SyspathsBootstrap

    Public SysnService As syspathsLib.ISysn
    Public RepProxy As syspathsLib.IREP

    Private Sub ParseVersion(ByRef productName As String, ByRef productVersion As String, ByRef majorVersion As Long, ByRef versionText As String)
        Dim firstDot As Integer, secondDot As Integer, thirdDot As Integer
        Dim separator As String = "."
        firstDot = InStr(versionText, separator, CompareMethod.Text)
        secondDot = InStr(firstDot + 1, versionText, separator, CompareMethod.Text)
        thirdDot = InStr(secondDot + 1, versionText, separator, CompareMethod.Text)
        If thirdDot > 0 Then
            productName = Left(versionText, secondDot - 1)
            productVersion = Mid(versionText, secondDot + 1, thirdDot - secondDot - 1)
            majorVersion = CLng(Val(Mid(versionText, thirdDot + 1, (Len(versionText) - thirdDot))))
        Else
            ' Text with fewer than three dots falls back to these fixed values.
            productName = "18.03"
            productVersion = "0"
            majorVersion = 0
        End If

    End Sub


    Sub InitializeSyspaths(ByVal pr_offset As SYSNProductEnum, ByVal MultiVersCNFGR1 As String, ByVal vers As String)

        On Error GoTo errEnd

        ' Runs only while no service exists, so calls after a successful setup do nothing.
        If SysnService Is Nothing Then
            Dim objsys As New REX.Common.Syspaths.Sysn
            SysnService = objsys.Interface
            ' If the interface comes back as Nothing, RepProxy is left unchanged and nothing else
            ' is set up.
            If Not SysnService Is Nothing Then

                Dim mnyname As String
                Dim mnyver As String
                Dim lav As Long
                ParseVersion(mnyname, mnyver, lav, vers)

                ' The parsed product name is passed both as the product name and as the path name.
                Dim pathname As String = mnyname
                RepProxy = SysnService.REP
                RepProxy.InitProductByEnum(pr_offset)
                RepProxy.SetRegistryPath( _
        RepProxy.CreateProductAppRegPath(mnyname, MultiVersCNFGR1, "") _
                    )
                RepProxy.InitProductVersion(mnyname, pathname, mnyver, _
            lav)

                RepProxy.Init()

            End If
        End If

        ' Keeps a successful run from falling into the error handler.
        Exit Sub

errEnd:
        ' Any error clears SysnService, so the next call retries from the start; RepProxy is
        ' cleared too and the error is passed on to the caller.
        Dim setupError As Exception = Err.GetException()
        SysnService = Nothing
        RepProxy = Nothing
        Throw setupError
    End Sub

    Function GetProfessionalProductName(ByVal pr_offset As SYSNProductEnum, ByVal MultiVersCNFGR1 As String, ByVal vers As String) As String

        ' Returns an empty string when GetProductName gives an empty name.
        GetProfessionalProductName = ""
        Dim mys As String = GetProductName(pr_offset, MultiVersCNFGR1, vers)

        If mys <> "" Then GetProfessionalProductName = mys & "Prof"

    End Function

End Module
End Namespace

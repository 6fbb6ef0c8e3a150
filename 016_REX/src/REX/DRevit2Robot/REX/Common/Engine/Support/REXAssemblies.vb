' Resolves assemblies the runtime cannot find on its own. Initialize hooks AssemblyResolve on the
' current AppDomain, and each failed load then calls it. It answers only for simple names that
' this assembly itself references. It looks in the REX Shared module folder, then the install's
' Assemblies folder, then AssemblyCache, and loads the file found. Option Compare Text makes the
' name comparison case-insensitive.
Option Compare Text

Imports Autodesk.REX.Common
Imports System.Reflection

Namespace REX.DRevit2Robot.REX.Common.Engine.Support
    Public Class REXAssemblies
        Public Sub Initialize()
            ' Calling Initialize twice adds the handler twice.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AssemblyResolve
        End Sub

        Public Function AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly
            Dim rExt As New Autodesk.REX.Common.REXEnvironment(REXConst.REX_DedicatedVersionName)
            Dim REXInstallDir As String = rExt.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.RInstallDir)
            ' Without an install directory no lookup happens and Nothing is returned.
            If System.IO.Directory.Exists(REXInstallDir) Then
                Dim myAsm As Assembly = Assembly.GetExecutingAssembly
                Dim RefAsm As AssemblyName() = myAsm.GetReferencedAssemblies()
                Dim NeededAsm As String = ""
                For Each asm As AssemblyName In RefAsm
                    If asm.FullName.Split(","c)(0) = args.Name.Split(","c)(0) Then
                        Dim AsmNm = args.Name.Split(","c)(0) + ".dll"
                        Dim AsmFld = rExt.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.RInstallDir, "Shared")
                        NeededAsm = System.IO.Path.Combine(AsmFld, AsmNm)
                        If System.IO.File.Exists(NeededAsm) Then
                            Exit For
                        End If
                        AsmFld = System.IO.Path.Combine(REXInstallDir, "Assemblies")
                        NeededAsm = System.IO.Path.Combine(AsmFld, AsmNm)
                        ' The AssemblyCache path is built without its own check; the existence
                        ' test after the loop covers it.
                        If Not System.IO.File.Exists(NeededAsm) Then
                            AsmFld = System.IO.Path.Combine(REXInstallDir, "AssemblyCache")
                            NeededAsm = System.IO.Path.Combine(AsmFld, AsmNm)
                        End If
                        Exit For
                    End If
                Next
                ' NeededAsm stays empty when no reference matched, so this test fails and Nothing
                ' is returned, letting the load fail normally.
                If System.IO.File.Exists(NeededAsm) Then
                    Dim retobj As Assembly
                    Try
                        retobj = Assembly.LoadFrom(NeededAsm)
                    Catch
                        Return Nothing
                    End Try
                    Return retobj
                End If
            End If
            Return Nothing
        End Function
    End Class

End Namespace

Option Explicit On
Option Strict On

Namespace REX.DRevit2Robot
    Partial Public Class clRevitGroupsScope

        ''' <summary>
        ''' A new group of the elements in the active document; Nothing when the host refuses it.
        ''' </summary>
        Public Function CreateGroup(ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.DB.Group
            Try
                Return RevitSections.SectionLoader.ActiveDocument.Create.NewGroup(elements)
            Catch ex As System.Exception
                Return Nothing
            End Try
        End Function

    End Class
End Namespace

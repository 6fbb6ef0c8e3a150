' Holds one module-level ElementSet that callers fill and then copy into the active document's UI
' selection. InitSelectionSet must run first, because the set is Nothing until then and
' AddToSelection would fail.
Namespace RevitFamilyTools
Partial Module RevitFamilyUtils

    Private SelectedElements As Autodesk.Revit.DB.ElementSet

    ''' <summary>
    ''' Replaces any earlier set, discarding elements added before.
    ''' </summary>
    Public Sub InitSelectionSet()
        SelectedElements = RevitSections.SectionLoader.RevitApplication.Create.NewElementSet
    End Sub
    Public Sub AddToSelection(ByVal RevitElement As Autodesk.Revit.DB.Element)
        SelectedElements.Insert(RevitElement)
    End Sub
    Public Function GetSelectionSet() As Autodesk.Revit.DB.ElementSet
        GetSelectionSet = SelectedElements
    End Function

    Public Sub SelectElementsInUi()
        Dim revElem As Autodesk.Revit.DB.Element
        ' A new UIDocument is built around the active UI document's Document to reach its
        ' Selection.
        Dim revUIdoc As Autodesk.Revit.UI.UIDocument = New Autodesk.Revit.UI.UIDocument(RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document)
        ' The current UI selection is cleared first, so afterwards only the collected elements are
        ' selected.
        revUIdoc.Selection.Elements.Clear()
        For Each revElem In SelectedElements
            revUIdoc.Selection.Elements.Add(revElem)
        Next
    End Sub
End Module
End Namespace

' Decides whether an element passes a selection filter. When NoFilter is set every element passes,
' and otherwise only elements in the assigned ElementSet pass. Assigning a set also adds the
' members of each group in it to that same set, so elements inside a selected group match too.
' Assigning Nothing turns the filter off.
Imports Autodesk.Revit
Namespace REX.DRevit2Robot
Public Class clFilter
    Public NoFilter As Boolean
    Private m_selection As Autodesk.Revit.DB.ElementSet

    ' New
    ' -----------------------------------------------------
    Public Sub New(Optional ByVal HasFilter As Boolean = False)
        ' Called with no argument, the filter is off and exist returns True for every element.
        NoFilter = Not HasFilter
        m_selection = Nothing
    End Sub

    ' Property Selection() As Autodesk.Revit.DB.ElementSet
    ' -------------------------------------------------------------------------
    Property Selection() As Autodesk.Revit.DB.ElementSet
        Get
            Selection = m_selection
        End Get
        Set(ByVal value As Autodesk.Revit.DB.ElementSet)
            m_selection = value

            ' A missing selection means no filtering, not an empty filter that rejects everything.
            If m_selection Is Nothing Then
                NoFilter = True
            Else

                ' Koukni na Grupy a vymen je za jejich obsah
                ' ----------------------------------------------------------
                Dim element As Autodesk.Revit.DB.Element, temp As Autodesk.Revit.DB.Element
                ' Members are gathered in a separate set so that m_selection is not changed while
                ' it is being enumerated.
                Dim ResultSelection As Autodesk.Revit.DB.ElementSet = New Autodesk.Revit.DB.ElementSet
                Dim Cast As Autodesk.Revit.DB.Group
                Dim cset As Autodesk.Revit.DB.ElementArray

                NoFilter = False

                ' Sestav novy Selection set...
                For Each element In m_selection

                    ' Only groups directly in the selection are expanded; a group that is itself a
                    ' member is added but not opened.
                    If TypeOf element Is Autodesk.Revit.DB.Group Then

                        Cast = element
                        cset = Cast.Members
                        If Not cset Is Nothing Then

                            For Each temp In cset
                                ResultSelection.Insert(temp)
                            Next temp

                        End If
                    End If


                Next element

                ' The group members are added to the assigned set object itself, and the group
                ' elements stay in it as well.
                For Each element In ResultSelection
                    m_selection.Insert(element)
                Next element

            End If
        End Set
    End Property

    ' Public Function exist(ByVal element As Autodesk.Revit.DB.Element) As Boolean
    ' -------------------------------------------------------------------------
    Public Function exist(ByVal element As Autodesk.Revit.DB.Element) As Boolean

        '  V Selection je?
        exist = NoFilter
        ' With filtering on, an element passes only if the expanded selection contains it; a
        ' Nothing selection rejects it.
        If exist = False Then
            If Not Selection Is Nothing Then
                If Selection.Contains(element) Then
                    exist = True
                End If
            End If
        End If

    End Function

End Class
End Namespace

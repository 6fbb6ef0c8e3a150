' Exports each qualifying Revit plan view to a temporary DWG file, loads that file into Robot as a
' new background placed at the view's level, and saves it. The views come from
' AxisGridSyncTool.ViewElements. A view qualifies only when it is a floor or engineering plan with
' a level and holds at least one element outside a fixed set of categories. The background numbers
' that exist before the loop are captured once. Any of them whose name matches an exported view is
' flagged, and all flagged ones are removed after the loop. Option Compare Text makes every string
' comparison here case-insensitive, including the background name match.
Option Compare Text

Imports Autodesk.Revit.DB
Imports FileChecks
Imports Localization
Imports ProgressState
Imports RevitAxisSync
Imports RevitRobotExchange
Imports RevitSections
Imports RobotUtilities

Namespace BackgroundExport
Module BackgroundExporter

        ''' <summary>
        ''' Does nothing; all export state is local to InsertBackgroundViews.
        ''' </summary>
        Public Sub Initialize()
        End Sub

        ''' <summary>
        ''' Does nothing; no resources outlive a run.
        ''' </summary>
        Public Sub Shutdown()
        End Sub

        'Wyrysowanie tla
        Public Sub Run()
            ' Run is the only entry point and simply performs the whole export pass.
            Call InsertBackgroundViews()
        End Sub

#Region "Implementacja"

        ''' <summary>
        ''' Passed as the second argument of Backgrounds.Create for every background this module
        ''' creates.
        ''' </summary>
        Const adDrawBackgroundFromRevit As Boolean = False

        Private Sub InsertBackgroundViews()
            Dim PrefixPath As String
            Dim Fname As String
            Dim FnamePath As String
            Dim ViewName As String = ""
            Dim vOpt As Autodesk.Revit.DB.DWGExportOptions
            'Makro/obsługa postępu
            Dim cnt As Integer
            Dim cntViews As Integer
            'Wskaznik tly
            Dim MyBackground As RobotOM.RobotBackground
            'Parametry wstawienia tla
            Dim InsertPointX As Double
            Dim InsertPointY As Double
            'Docelowy punkt startowy podkladu
            Dim InsertCADPoint As XYZ

            'Tablica informacji o istniejacym tle
            Dim RTBackgrounds() As Integer
            'Ilosc istniejacych tel
            Dim cntRTBackgrounds As Integer
            'Rozmiar tablicy tel
            Dim cntRTRemoveBackground() As Boolean

            'Sciezka
            PrefixPath = RobotModelUtils.GetSystemPath(CType(0, syspathsLib.SYSNPathTypeDummy), CType(9, syspathsLib.SYSNPaths))

            'Brak sciezki
            If PrefixPath = "" Then PrefixPath = "C:\"

            ' The one ViewSet is reused and cleared before each export, so each DWG holds exactly
            ' one view. The background numbers read next are a snapshot taken before any new
            ' background is created, so the removal pass only ever touches older backgrounds.
            ' ReDim gives the flag array cntRTBackgrounds+1 slots, of which only the first
            ' cntRTBackgrounds are used.
            Dim ViewSet As New ViewSet()
            'Pobranie tel
            RTBackgrounds = ExchangeBridge.RobotApp.Project.Backgrounds.GetAllNumbers
            'Pobranie ilosci tel
            cntRTBackgrounds = RTBackgrounds.GetLength(0)
            'Ustawienie wskaznika usuniecia tla
            ReDim cntRTRemoveBackground(cntRTBackgrounds)

            'Okreslenie postepu
            cnt = 0
            ' cntViews is both the progress range and the denominator of the step text. When it is
            ' zero nothing is exported and no old background is removed.
            cntViews = AxisGridSyncTool.ViewElements.Size

            If cntViews > 0 Then
                ProgressContext.SetProgressRange(cntViews)

                Dim view As View
                For Each view In AxisGridSyncTool.ViewElements
                    cnt += 1
                    ' Builds step text such as "<ProgCreateView>: 3/12 - Level 1" and reports it
                    ' with the view's element id.
                    ProgressContext.ReportStep(LocalizedStrings.ProgCreateView & ": " & Format(cnt, "") & "/" & Format(cntViews, "") & " - " & view.ViewName, view.Id.IntegerValue, True)
                    Try

                        ' Only plans tied to a level continue, because GenLevel.Elevation later
                        ' gives the background's height.
                        If view.ViewType = ViewType.EngineeringPlan Or view.ViewType = ViewType.FloorPlan Then
                            If Not view.GenLevel Is Nothing Then
                                ' Views that show only elements from the excluded categories
                                ' produce no background.
                                If FileIsLoggedColectorINDPlan(view) Then
                                    'Dla kazdego poziomu
                                    Dim lev As ViewPlan = view
                                    'Wyzerowanie listy widokow
                                    ViewSet.Clear()
                                    'Dodanie aktualnego
                                    ViewSet.Insert(view)
                                    'pobranie nazwy
                                    ViewName = view.ViewName
                                    ' Falls back from the view name to the element name and then
                                    ' to the id, so the file name is never blank; for example an
                                    ' unnamed view with id 12345 yields "12345.dwg".
                                    If Trim(ViewName) = "" Then
                                        ViewName = CType(view, Element).Name
                                    End If
                                    ' If no name use ID
                                    If Trim(ViewName) = "" Then
                                        ViewName = CType(view, Element).Id.IntegerValue.ToString()
                                    End If
                                    'Przygotowanie sciezki
                                    vOpt = New DWGExportOptions()
                                    ' Metres here match the .Units = "m" set on the background
                                    ' below, so the drawing is not rescaled.
                                    vOpt.FileVersion = CType(1, Autodesk.Revit.DB.ACADVersion)
                                    vOpt.TargetUnit = ExportUnit.Meter
                                    vOpt.SharedCoords = False

                                    ' PrefixPath is concatenated directly, so it must end with a
                                    ' separator, as the "C:\" fallback does. For example,
                                    ' "D:\tmp\" and "Level 1" give "D:\tmp\Level 1.dwg", the file
                                    ' Export writes for that folder and name.
                                    Fname = PrefixPath & ViewName & ".dwg"

                                    FnamePath = PrefixPath & ViewName & ".pcp"
                                    ' Writes the DWG (and possibly the .pcp beside it) into
                                    ' PrefixPath under ViewName.
                                    SectionLoader.ActiveDocument.Export(PrefixPath, ViewName, ViewSet, vOpt)

                                    'Dodanie nowego tla
                                    MyBackground = ExchangeBridge.RobotApp.Project.Backgrounds.Create(Fname, adDrawBackgroundFromRevit)


                                    'Jesli dodanie tla sie powiodlo
                                    If Not MyBackground Is Nothing Then

                                        'Pobranie punktu 0 rzutu
                                        InsertPointX = MyBackground.InsertParams.ReferencePoint.X
                                        ' The background's own reference point plus the level
                                        ' elevation forms a Revit-side point, which
                                        ' clTransform.PointRST2RSA converts into the Robot
                                        ' position used for insertion.
                                        InsertPointY = MyBackground.InsertParams.ReferencePoint.Y
                                        'Wyliczenie punktu startowego
                                        InsertCADPoint = REX.DRevit2Robot.clTransform.Instance.PointRST2RSA(New XYZ(InsertPointX, InsertPointY, view.GenLevel.Elevation))

                                        ' The insertion point takes X and Y from the converted
                                        ' point, and the position on the normal axis takes its Z,
                                        ' which carries the level elevation.
                                        With MyBackground.InsertParams
                                            .Units = "m"
                                            .InsertionPoint.X = InsertCADPoint.X
                                            .InsertionPoint.Y = InsertCADPoint.Y
                                            .PositionOnNormalAxis = InsertCADPoint.Z
                                        End With

                                        'Opcje zakresu wyswietlania podkladu dla calego obiektu
                                        MyBackground.VisibilityRange.Type = CType(1, RobotOM.IRobotBackgroundVisibilityRangeType)

                                        'Zapisanie podkladu robota
                                        MyBackground.Save()

                                        'Potnij istniejace
                                        MarkBackgroundsForRemoval(RTBackgrounds, cntRTBackgrounds, cntRTRemoveBackground, ViewName)

                                    End If

                                    ' The temporary files are removed whether or not Create
                                    ' returned a background, because Robot has already read the
                                    ' DWG by this point.
                                    If FilePathHelper.GetFileSystem().FileExists(Fname) Then
                                        FilePathHelper.GetFileSystem().DeleteFile(Fname, False)
                                    End If
                                    If FilePathHelper.GetFileSystem().FileExists(FnamePath) Then
                                        FilePathHelper.GetFileSystem().DeleteFile(FnamePath, False)
                                    End If

                                End If
                            End If
                        End If
                    Catch er As Exception
                        ' A failure on one view is swallowed so the loop goes on with the next
                        ' view; only files whose path has been built are deleted.
                        If Fname <> "" AndAlso FilePathHelper.GetFileSystem().FileExists(Fname) Then
                            FilePathHelper.GetFileSystem().DeleteFile(Fname, False)
                        End If
                        If FnamePath <> "" AndAlso FilePathHelper.GetFileSystem().FileExists(FnamePath) Then
                            FilePathHelper.GetFileSystem().DeleteFile(FnamePath, False)
                        End If
                    End Try
                Next
                'Makro/Postep
                ProgressContext.SetProgressRange(0)
                'Usuniecie zbednych tel z listy tel Robota
                RemoveRTBackgrounds(RTBackgrounds, cntRTBackgrounds, cntRTRemoveBackground)
            End If
        End Sub

        ''' <summary>
        ''' Returns True as soon as any non-type element in the view has a category outside the
        ''' listed ids. Elements without a category are ignored, and an empty view gives False.
        ''' </summary>
        Private Function FileIsLoggedColectorINDPlan(ByVal view As View) As Boolean

            Dim bResult As Boolean = False
            'Collecting INDPLAN ELEMENTS
            Dim collector2 As FilteredElementCollector = New FilteredElementCollector(SectionLoader.ActiveDocument, view.Id)
            ' Collecting with the view id limits the set to elements visible in that view.
            Dim INDPLANElements As IList(Of Element) = collector2.WhereElementIsNotElementType().ToElements()
            'Jakakolwiek obecnosc elementow poza standardowymi powoduje, ze tlo jest dodawane
            Dim INDPLANElement As Element

            For Each INDPLANElement In INDPLANElements
                If Not INDPLANElement.Category Is Nothing Then
                    Select Case INDPLANElement.Category.Id.IntegerValue
                        ' Listed categories match here and do nothing, so they alone never make a
                        ' view qualify.
                        Case -2000501, -2000500, -2000535, -2006045, _
                        -2000279, -2000510, -2000515, -2000278
                        Case Else
                            bResult = True
                            Exit For
                    End Select
                End If
            Next

            Return bResult
        End Function

        'Oznaczenie tel do usuniecia
        Private Sub MarkBackgroundsForRemoval(ByVal RTBackgrounds() As Integer, ByVal cntRTBackgrounds As Integer, ByVal cntRTRemoveBackground() As Boolean, ByVal BackgroundName As String)

            ' Arrays are references even when passed ByVal, so flags set here land in the caller's
            ' array. Every background whose name equals BackgroundName, ignoring case, is flagged,
            ' so duplicates are all removed.
            Dim i As Integer

            'Oznaczenie swiate to do usuniecia
            For i = 0 To cntRTBackgrounds - 1 Step 1
                If BackgroundName = ExchangeBridge.RobotApp.Project.Backgrounds.Get(RTBackgrounds(i)).Name Then
                    cntRTRemoveBackground(i) = True
                End If
            Next

        End Sub

        'Usuniecie tel wirtualnych
        Private Sub RemoveRTBackgrounds(ByVal RTBackgrounds() As Integer, ByVal cntRTBackgrounds As Integer, ByVal cntRTRemoveBackground() As Boolean)

            ' Walks from the last index to the first and removes each flagged background by its
            ' number.
            Dim i As Integer
            'Usuniecie tel wirtualnych
            For i = cntRTBackgrounds - 1 To 0 Step -1
                If cntRTRemoveBackground(i) Then
                    ExchangeBridge.RobotApp.Project.Backgrounds.Remove(RTBackgrounds(i))
                End If
            Next
        End Sub

#End Region

End Module
End Namespace

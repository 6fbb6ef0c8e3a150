Option Compare Text

Namespace LevelSync
''' <summary>
''' Utility class for conversion between Revit and Robot levels
''' </summary>
''' <remarks></remarks>
Partial Module LevelTable

#Region "Member variables"
    ' Lists of level data
    Private levelElevations() As Double          ' Level elevation value
    Private levelNames() As String          ' Level name
    Private levelIds() As Autodesk.Revit.DB.ElementId     ' Level Id in Revit document

    ''' <summary>
    ''' Holds the index of the storey whose elevation the level should take. Index 0 is "---".
    ''' </summary>
    Private storeyForLevel() As Integer         ' Index of the Robot storey that the level copies
    Private levelCount As Integer           ' Level count

    Private storeyDictionary As Scripting.Dictionary    ' For storing levels of Robot structure by sorting ascending
    ' used to increase performance of searching levels on Revit model for Robot object elevation.

    Private storeyElevations() As Double    ' Storey elevations that system uses to get the objects located between levels
    Private storeyCount As Integer   ' Storey count
    ''' <summary>
    ''' Maps an object number to its storey index and storey name.
    ''' </summary>
    Private objectStoreys As Generic.Dictionary(Of Integer, Generic.KeyValuePair(Of Integer, String))   ' Assignment of objects with levels

    Private Const FeetToMeters = 0.3048
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Method that initializes member variables storing levels data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Initialize()
        levelCount = 0
        ' Resetting storeyCount to 0 makes BuildStoreyElevations rebuild on next use.
        storeyCount = 0
        storeyDictionary = CreateObject("Scripting.Dictionary")
        objectStoreys = New Generic.Dictionary(Of Integer, Generic.KeyValuePair(Of Integer, String))
    End Sub

    ''' <summary>
    ''' Method that deletes information about levels and frees the memory
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>return number of levels</remarks>
    Public Function ClearAndGetCount() As Integer
        ' Only the object-to-storey map is released. The level arrays and levelCount stay as they
        ' are.
        ClearAndGetCount = levelCount
        objectStoreys = Nothing
    End Function

    ''' <summary>
    ''' Method that returns name of level with given Id
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLevelName(ByVal index As Integer) As String
        GetLevelName = ""
        If index >= 0 And index < levelCount Then
            GetLevelName = levelNames(index)
        End If
    End Function

    ''' <summary>
    ''' Method that returns elevation of level with given Id
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElevation(ByVal index As Integer) As Double
        GetElevation = 0.0
        If index >= 0 And index < levelCount Then
            GetElevation = levelElevations(index)
        End If
    End Function

    ''' <summary>
    ''' Method that returns the Revit level's Id corresponsing to level
    ''' with given Id (in the list of levels in REX object)
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLevelId(ByVal index As Integer) As Autodesk.Revit.DB.ElementId
        If index >= 0 And index < levelCount Then
            GetLevelId = levelIds(index)
        Else
            ' An out-of-range index gives ElementId 0, not the document's invalid id.
            GetLevelId = New Autodesk.Revit.DB.ElementId(0)
        End If
    End Function

    ''' <summary>
    ''' Adds a level to the list of Robot levels
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="id"></param>
    ''' <param name="elevation"></param>
    ''' <remarks></remarks>
    Public Sub AddLevel(ByRef name As String, _
        ByRef id As Autodesk.Revit.DB.ElementId, _
        ByRef elevation As Double)
        levelCount = levelCount + 1
        ' The upper bound levelCount leaves one spare slot. The live entries are 0 to levelCount -
        ' 1 across the three parallel arrays.
        ReDim Preserve levelElevations(levelCount)
        ReDim Preserve levelNames(levelCount)
        ReDim Preserve levelIds(levelCount)
        levelNames(levelCount - 1) = name
        levelIds(levelCount - 1) = id
        ' Stored in meters. Example: 10 ft becomes 3.048 m.
        levelElevations(levelCount - 1) = elevation * FeetToMeters
        RevitRobotExchange.ExchangeBridge.Statistics.nLevels = RevitRobotExchange.ExchangeBridge.Statistics.nLevels + 1
    End Sub

    ''' <summary>
    ''' Finds the first level that is close to the given elevation
    ''' </summary>
    ''' <param name="elevation"></param>
    ''' <returns></returns>
    ''' <remarks>Tolerance is 1% of the distance between the first two levels (0.01 if there are fewer levels)</remarks>
    Public Function FindLevelIndex(ByVal elevation As Double) As Integer
        Dim tolerance As Double, factor As Double
        Dim i As Integer
        FindLevelIndex = -1
        factor = 0.01
        tolerance = factor
        If levelCount >= 2 Then
            ' The tolerance comes from the first two entries in array order. Example: 0 m and 3.5
            ' m give 0.035 m. If those two share an elevation the tolerance is 0, and the strict
            ' comparison matches nothing.
            tolerance = System.Math.Abs(levelElevations(1) - levelElevations(0)) * factor
        End If
        For i = 0 To levelCount - 1
            If System.Math.Abs(levelElevations(i) - elevation) < tolerance Then
                ' The first level within tolerance wins, not the closest one.
                FindLevelIndex = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Find nearest highest
    ''' </summary>
    ''' <param name="elevation"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindIndexAtOrAbove(ByVal elevation As Double) As Integer
        FindIndexAtOrAbove = FindNearestIndex(elevation, True)
    End Function

    ''' <summary>
    ''' Find nearest lowest level
    ''' </summary>
    ''' <param name="elevation"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindIndexAtOrBelow(ByVal elevation As Double) As Integer
        FindIndexAtOrBelow = FindNearestIndex(elevation, False)
    End Function

    Private Function FindNearestIndex(ByVal elevation As Double, ByVal above As Boolean) As Integer
        Dim bestDistance As Double, distance As Double
        Dim i As Integer, bestIndex As Integer = -1
        For i = 0 To levelCount - 1
            If above Then
                distance = levelElevations(i) - elevation
            Else
                distance = elevation - levelElevations(i)
            End If
            If distance >= 0 Then
                If bestIndex < 0 Then
                    ' The seed sits just above the first candidate, so the first non-negative
                    ' distance is always accepted. The strict comparison keeps the earlier index
                    ' on ties. A distance of 0 counts, so a level exactly at the elevation
                    ' qualifies in both directions. The result is -1 when no level is on the
                    ' requested side.
                    bestDistance = distance + 1
                End If
                If bestDistance > distance Then
                    bestDistance = distance
                    bestIndex = i
                End If
            End If
        Next

        FindNearestIndex = bestIndex
    End Function

    ''' <summary>
    ''' Method that returns the index of the storey the given object is assigned to
    ''' </summary>
    ''' <param name="objectNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetStoreyIndex(ByVal objectNumber As Integer) As Integer
        ' Mapped storeys start at 1, so 0 means the object is not mapped.
        GetStoreyIndex = 0
        ' objectStoreys is Nothing before Initialize and after ClearAndGetCount, so this lookup
        ' would throw then.
        If objectStoreys.ContainsKey(objectNumber) Then
            GetStoreyIndex = objectStoreys(objectNumber).Key
        End If
    End Function

    ''' <summary>
    ''' Method that returns the name of the storey the given object is assigned to
    ''' </summary>
    ''' <param name="objectNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetStoreyName(ByVal objectNumber As Integer) As String
        GetStoreyName = ""
        If objectStoreys.ContainsKey(objectNumber) Then
            GetStoreyName = objectStoreys(objectNumber).Value
        End If
    End Function

    ''' <summary>
    ''' Method that adds a level to the list and the Revit document
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="elevation"></param>
    ''' <param name="document"></param>
    ''' <remarks></remarks>
    Public Sub EnsureLevel(ByVal name As String, ByVal elevation As Double, ByVal document As Autodesk.Revit.Creation.Document)
        Dim index As Integer = FindLevelIndex(elevation)
        If index < 0 Then
            Dim newLevel As Autodesk.Revit.DB.Level = RevitSections.SectionLoader.CreateLevel(document, elevation, name)
            CreateLevelPlan(document, newLevel)
            RevitRobotExchange.ExchangeBridge.ErrorLog.WriteEntry(Localization.LocalizedStrings.LevelCreated() & " '" & name & "': " & Trim(Str(elevation)), -1, False, False, True)
            If newLevel IsNot Nothing Then
                ' EnsureLevel takes the elevation in meters, while AddLevel expects feet and
                ' multiplies by FeetToMeters. Dividing here makes the round trip exact: 3.048
                ' becomes 10 ft and is stored as 3.048 m.
                AddLevel(name, newLevel.Id, elevation / FeetToMeters)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the elevation of the storey with the given index
    ''' </summary>
    ''' <param name="storeyIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStoreyElevation(ByVal storeyIndex As Integer)
        ' Index 0 is the "---" slot, whose elevation comes from GetStoreyBase(1). Indices from 1 up
        ' read GetStoreyTop for that storey.
        If storeyIndex = 0 Then
            GetStoreyElevation = GetStoreyBase(1)
        Else
            GetStoreyElevation = GetStoreyTop(storeyIndex)
        End If
    End Function

    ''' <summary>
    ''' Method that fills list of levels in the document
    ''' </summary>
    ''' <param name="document"></param>
    ''' <remarks></remarks>
    Public Sub ImportStoreys(ByVal document As Autodesk.Revit.Creation.Document)
        Dim storeyIndex As Integer
        For storeyIndex = 1 To RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Count
            If storeyIndex = 1 Then
                ' The "---" level is ensured once, before storey 1.
                EnsureLevel("---", GetStoreyBase(storeyIndex), document)
            End If
            EnsureLevel(RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(storeyIndex).Name, GetStoreyTop(storeyIndex), document)
        Next storeyIndex
    End Sub

    ''' <summary>
    ''' Marks a level with the storey's name at another elevation to be moved to the storey;
    ''' otherwise, if no level exists at the storey's elevation, queues the storey for creation
    ''' </summary>
    ''' <param name="storeyIndex"></param>
    ''' <param name="storeyName"></param>
    ''' <param name="elevation"></param>
    ''' <param name="pendingStoreys"></param>
    ''' <param name="pendingCount"></param>
    ''' <remarks></remarks>
    Private Sub QueueStoreyLevel(ByVal storeyIndex As Integer, _
        ByVal storeyName As String, _
        ByVal elevation As Double, _
        ByRef pendingStoreys As Integer(), _
        ByRef pendingCount As Integer)

        Dim i As Integer

        For i = 0 To levelCount - 1
            If levelNames(i) = storeyName Then
                ' A level with the storey's name at a different elevation is marked to take this
                ' storey's elevation, and the storey is not queued. Option Compare Text makes this
                ' name test case-insensitive. A same-named level already at the elevation falls
                ' through to the check below.
                If System.Math.Abs(levelElevations(i) - elevation) > SameElevation Then
                    storeyForLevel(i) = storeyIndex
                    Return
                End If
            End If
        Next

        For i = 0 To levelCount - 1
            ' Any level within 1e-6 m of the storey elevation satisfies the storey, whatever its
            ' name, so nothing is queued.
            If System.Math.Abs(levelElevations(i) - elevation) < SameElevation Then
                Return
            End If
        Next

        pendingCount = pendingCount + 1

        ' Preserve keeps the earlier queued indices, and the array grows by one each time.
        ReDim Preserve pendingStoreys(pendingCount)
        pendingStoreys(pendingCount - 1) = storeyIndex
    End Sub

    ''' <summary>
    ''' Maps the objects of all Robot storeys to their storeys
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MapAllStoreyObjects()
        Dim storeyTotal As Object
        storeyTotal = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Count
        ' storeyTotal is an Object, so this comparison and the loop bound are resolved by late
        ' binding.
        If storeyTotal > 0 Then
            Dim i As Integer
            For i = 1 To storeyTotal
                MapStoreyObjects(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Create and set levels names according to the Robot level names
    ''' </summary>
    ''' <param name="document"></param>
    ''' <remarks></remarks>
    Public Sub SyncLevels(ByVal document As Autodesk.Revit.Creation.Document)
        Dim anyPending As Boolean
        Dim levelMoved As Boolean
        Dim i As Integer, j As Integer, pass As Integer, pendingCount As Integer = 0
        Dim pendingStoreys(1) As Integer
        ' This covers only the levels present when SyncLevels starts. Levels added later by
        ' EnsureLevel are never marked. A value of -1 means the level is not marked.
        ReDim storeyForLevel(levelCount)

        ' Mark as non-existen corresponding Revit level for each level
        For i = 0 To levelCount - 1
            storeyForLevel(i) = -1
        Next i

        ' Sort Robot levels by elevation
        Dim storeyTotal As Object = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Count
        If storeyTotal > 0 Then
            ' Slot 0 stands for "---" and slots 1 to storeyTotal stand for the storeys. Only
            ' entries that MarkMatchedStoreys leaves at 0 are queued.
            Dim storeyFlags(storeyTotal + 1) As Integer
            For i = 0 To storeyTotal
                storeyFlags(i) = 0
            Next i

            MarkMatchedStoreys(storeyFlags)

            ' Search the levels without an object assigned to it to set a list of levels that coincide with stories
            For i = 1 To storeyTotal
                If i = 1 Then
                    If storeyFlags(0) = 0 Then
                        ' Queued as index 0 so that GetStoreyElevation and the creation loop map
                        ' it back to "---" and GetStoreyBase(1).
                        QueueStoreyLevel(i - 1, "---", GetStoreyBase(i), pendingStoreys, pendingCount)
                    End If
                End If
                If storeyFlags(i) = 0 Then
                    QueueStoreyLevel(i, _
                        RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(i).Name, GetStoreyTop(i), pendingStoreys, pendingCount)
                End If
                ' Objects are mapped for every storey, whether or not it was queued.
                MapStoreyObjects(i)
            Next i
        End If

        anyPending = False
        ' Each pass tries every marked level from the highest index down. A level for which
        ' CanMoveLevel returns False stays marked and is tried again on the next pass. Every pass
        ' that moves something clears at least one mark, so levelCount + 1 passes are enough. The
        ' loop stops early once a pass moves nothing.
        For pass = 0 To levelCount
            levelMoved = False
            anyPending = False
            For j = levelCount - 1 To 0 Step -1
                If storeyForLevel(j) >= 0 Then
                    Dim elevation As Double = GetStoreyElevation(storeyForLevel(j))
                    If CanMoveLevel(j, elevation) Then
                        MoveLevel(j, elevation)
                        storeyForLevel(j) = -1
                        levelMoved = True
                    Else
                        anyPending = True
                    End If
                End If
            Next j

            If Not levelMoved Then
                Exit For
            End If
        Next pass

        ' Creation runs only after the move passes. EnsureLevel still skips any storey that
        ' already has a level within FindLevelIndex tolerance.
        For j = 0 To pendingCount - 1
            i = pendingStoreys(j)
            If i = 0 Then
                EnsureLevel("---", GetStoreyBase(1), document)
            Else
                EnsureLevel(RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(i).Name, GetStoreyTop(i), document)
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Add objects assigned to Robot level to dictionary
    ''' </summary>
    ''' <param name="storeyIndex"></param>
    ''' <remarks></remarks>
    Private Sub MapStoreyObjects(ByVal storeyIndex As Integer)
        Dim storey As RobotOM.RobotStorey = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(storeyIndex)
        Dim objectList As String = storey.Objects
        ' A blank object list maps nothing and creates no selection.
        If Trim(objectList) <> "" Then
            Dim selection As RobotOM.RobotSelection = RevitRobotExchange.ExchangeBridge.RobotStructure.Selections.Create(RobotOM.IRobotObjectType.I_OT_OBJECT)
            If selection IsNot Nothing Then
                selection.FromText(objectList)
                Dim objectNumber As Integer
                Dim i As Integer
                For i = 1 To selection.Count
                    objectNumber = selection.Get(i)
                    ' An object listed by several storeys keeps the first one mapped. The callers
                    ' go from storey 1 upward, so the lowest storey index wins.
                    If Not objectStoreys.ContainsKey(objectNumber) Then
                        Dim storeyEntry As New Generic.KeyValuePair(Of Integer, String)(storeyIndex, storey.Name)
                        objectStoreys.Add(objectNumber, storeyEntry)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Method that assigns the level to a floor
    ''' </summary>
    ''' <param name="robotObject"></param>
    ''' <param name="floor"></param>
    ''' <remarks></remarks>
    Public Sub SetFloorLevel(ByVal robotObject As RobotOM.RobotObjObject, ByVal floor As Autodesk.Revit.DB.Floor)
        ' Only the first defining point's Z decides the floor level.
        Dim points As RobotOM.IRobotCollection = robotObject.Main.DefPoints
        If points.Count > 0 Then
            Dim i As Integer = 1
            Dim point As RobotOM.RobotGeoPoint3D = points.Get(i)
            ' Set Reference Level to the level corresponding to the z-coordinate of the first contour node
            Dim targetLevel As Autodesk.Revit.DB.Level = RevitSections.SectionLoader.GetParameterLevel(floor, Autodesk.Revit.DB.BuiltInParameter.LEVEL_PARAM)
            If targetLevel IsNot Nothing Then
                UpdateLevelElevation(targetLevel, point.Z)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Method that assigns levels for wall
    ''' </summary>
    ''' <param name="robotObject"></param>
    ''' <param name="wall"></param>
    ''' <remarks></remarks>
    Public Sub SetWallHeights(ByVal robotObject As RobotOM.RobotObjObject, ByVal wall As Autodesk.Revit.DB.Wall)

        Dim points As RobotOM.IRobotCollection = robotObject.Main.DefPoints
        Dim _count = points.Count
        If _count > 0 Then
            Dim point As RobotOM.RobotGeoPoint3D
            Dim i As Integer
            Dim sMin = 0.0
            Dim sMax = 0.0
            Dim _init = False
            ' Missing points are skipped. If every point is missing, neither constraint is set.
            For i = 1 To _count
                point = points.Get(i)
                If point IsNot Nothing Then
                    If Not _init Then
                        sMin = point.Z
                        sMax = point.Z
                        _init = True
                    Else
                        If sMin > point.Z Then
                            sMin = point.Z
                        End If
                        If sMax < point.Z Then
                            sMax = point.Z
                        End If
                    End If
                End If
            Next

            If _init Then
                Dim targetLevel As Autodesk.Revit.DB.Level

                targetLevel = RevitSections.SectionLoader.GetParameterLevel(wall, Autodesk.Revit.DB.BuiltInParameter.WALL_BASE_CONSTRAINT)
                If targetLevel IsNot Nothing Then
                    ' The base follows the lowest contour Z and the top follows the highest.
                    UpdateLevelElevation(targetLevel, sMin)
                End If

                targetLevel = RevitSections.SectionLoader.GetParameterLevel(wall, Autodesk.Revit.DB.BuiltInParameter.WALL_HEIGHT_TYPE)
                If targetLevel IsNot Nothing Then
                    UpdateLevelElevation(targetLevel, sMax)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Method for assigning levels to bars
    ''' </summary>
    ''' <param name="bar"></param>
    ''' <param name="instance"></param>
    ''' <remarks></remarks>
    Public Sub SetBeamLevels(ByVal bar As RobotOM.RobotBar, ByVal instance As Autodesk.Revit.DB.FamilyInstance)
        ' Instances without a level are skipped entirely.
        If instance.Level IsNot Nothing Then
            Dim targetLevel As Autodesk.Revit.DB.Level
            Dim s1 = bar.StartNode
            Dim s2 = bar.EndNode
            Dim n1 As RobotOM.RobotNode = RevitRobotExchange.ExchangeBridge.NodeServer.Get(s1)
            Dim n2 As RobotOM.RobotNode = RevitRobotExchange.ExchangeBridge.NodeServer.Get(s2)
            ' The reference level is set only for beams whose end nodes are level within 1e-6, so
            ' sloped beams keep theirs.
            If instance.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Beam _
                AndAlso System.Math.Abs(n1.Z - n2.Z) < SameElevation Then
                ' For beams Set Reference Level to the level corresponding to the bar elevation

                targetLevel = RevitSections.SectionLoader.GetParameterLevel(instance, Autodesk.Revit.DB.BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                If targetLevel IsNot Nothing Then
                    UpdateLevelElevation(targetLevel, n1.Z)
                End If
            End If
            If instance.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                ' For columns assign Base and Top Level
                Dim bottom As Double = n1.Z, top As Double = n1.Z
                If n2.Z > top Then
                    top = n2.Z
                End If
                If n2.Z < bottom Then
                    bottom = n2.Z
                End If

                ' Top level
                targetLevel = RevitSections.SectionLoader.GetParameterLevel(instance, Autodesk.Revit.DB.BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
                If targetLevel IsNot Nothing Then
                    UpdateLevelElevation(targetLevel, top)
                End If

                targetLevel = RevitSections.SectionLoader.GetParameterLevel(instance, Autodesk.Revit.DB.BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                If targetLevel IsNot Nothing Then
                    UpdateLevelElevation(targetLevel, bottom)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Create the array of storey elevations
    ''' </summary>
    ''' <remarks>Impoves performance of assigning levels for the objects</remarks>
    Private Sub BuildStoreyElevations()
        If storeyCount = 0 Then
            ' The extra slot 0 holds the "---" elevation. Example: 4 storeys give storeyCount 5
            ' and filled slots 0 to 4. The array is built only while storeyCount is 0, so
            ' Initialize forces a rebuild.
            storeyCount = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Count + 1
            ReDim storeyElevations(storeyCount)
            Dim i As Integer
            For i = 1 To RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Count
                If i = 1 Then
                    storeyElevations(0) = GetStoreyBase(i)
                End If
                storeyElevations(i) = GetStoreyTop(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Method to find level the object is attached to by the point elevation
    ''' </summary>
    ''' <param name="elevation"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FindStoreyIndex(ByVal elevation As Double) As Integer
        Dim upperDistance As Double, lowerDistance As Double
        Dim low As Integer, high As Integer, middle As Integer
        low = 0
        high = storeyCount - 1
        ' This is a binary search and relies on storeyElevations being in ascending order.
        ' Elevations at or beyond either end clamp to that end. Inside the range it returns the
        ' nearer of the two bracketing storeys, and a tie goes to the higher one. Example with 0,
        ' 3 and 6 m: an elevation of 4 ends with low 1 and high 2, and returns 1. With storeyCount
        ' 0 or 1 the loop never runs and the result is 0.
        While low < high
            If elevation <= storeyElevations(low) Then
                Return low
            End If
            If elevation >= storeyElevations(high) Then
                Return high
            End If
            ' Assigning the Double quotient to an Integer rounds half to even. Example: low 1,
            ' high 2 gives 1.5, which becomes 2, equal to high, so the bracketing pair is resolved
            ' by distance.
            middle = (low + high) / 2.0
            lowerDistance = elevation - storeyElevations(low)
            upperDistance = storeyElevations(high) - elevation
            If middle = low Or middle = high Then
                If lowerDistance < upperDistance Then
                    Return low
                Else
                    Return high
                End If
            End If
            If storeyElevations(middle) < elevation Then
                low = middle
            Else
                high = middle
            End If
        End While
    End Function

    ''' <summary>
    ''' Clear level elevations
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetElevations()
        ReDim levelElevations(0)
    End Sub

    ''' <summary>
    ''' Sort levels by elevation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SortLevels()
        Dim elevation As Double, i As Integer, j As Integer, minElevation As Double, name As String, id As Autodesk.Revit.DB.ElementId
        For i = 0 To levelCount - 1
            minElevation = levelElevations(i)
            For j = i + 1 To levelCount - 1
                ' Names and ids are swapped together with elevations so the parallel arrays stay
                ' aligned.
                If minElevation > levelElevations(j) Then
                    elevation = levelElevations(i)
                    levelElevations(i) = levelElevations(j)
                    levelElevations(j) = elevation
                    name = levelNames(i)
                    levelNames(i) = levelNames(j)
                    levelNames(j) = name
                    id = levelIds(i)
                    levelIds(i) = levelIds(j)
                    levelIds(j) = id
                    minElevation = levelElevations(i)
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Function for searching story by elevation
    ''' </summary>
    ''' <param name="point"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindNearestLevel(ByRef point) As Autodesk.Revit.DB.Level
        Dim distance As Double, bestDistance As Double
        Dim i As Integer, bestIndex As Integer
        FindNearestLevel = Nothing
        If levelCount > 0 Then
            For i = 0 To levelCount - 1
                Dim elevation As Double
                elevation = levelElevations(i)
                ' The point's Z, point(2), is taken in feet and converted to meters before
                ' comparing.
                distance = System.Math.Abs(elevation - (point(2) * FeetToMeters))
                ' The first level seeds the best distance, and ties keep the earlier index. The
                ' result is Nothing when the table is empty.
                If (i = 0) Or (distance < bestDistance) Then
                    bestIndex = i
                    bestDistance = distance
                End If
            Next i

            FindNearestLevel = RevitSections.SectionLoader.ActiveDocument.Element(levelIds(bestIndex))
        End If
    End Function

    ''' <summary>
    ''' Finds two closest lower and upper story for given interval
    ''' </summary>
    ''' <param name="top"></param>
    ''' <param name="bottom"></param>
    ''' <param name="LevelA"></param>
    ''' <param name="LevelB"></param>
    ''' <remarks></remarks>
    Public Sub FindBoundingLevels(ByVal top As Double, ByVal bottom As Double, ByRef LevelA As Autodesk.Revit.DB.Level, ByRef LevelB As Autodesk.Revit.DB.Level)
        Dim distance As Double, i As Integer
        Dim topIndex As Integer = -1, bottomIndex As Integer = -1
        Dim bottomDistance As Double, topDistance As Double
        ' With no levels, LevelA and LevelB are left exactly as the caller passed them.
        If levelCount > 0 Then
            For i = 0 To levelCount - 1
                Dim elevation As Double = levelElevations(i)
                ' Find top level closer to the interval top
                distance = top * FeetToMeters - elevation
                If distance >= 0 And (topIndex < 0 Or distance < topDistance) Then
                    topIndex = i
                    topDistance = distance
                End If

                ' Find bottom level closer to the interval bottom
                distance = elevation - bottom * FeetToMeters
                If distance >= 0 And (bottomIndex < 0 Or distance < bottomDistance) Then
                    bottomIndex = i
                    bottomDistance = distance
                End If
            Next i
            If topIndex >= 0 Then
                LevelA = RevitSections.SectionLoader.ActiveDocument.Element(levelIds(topIndex))
            Else
                LevelA = Nothing
            End If
            If bottomIndex >= 0 Then
                LevelB = RevitSections.SectionLoader.ActiveDocument.Element(levelIds(bottomIndex))
            Else
                LevelB = Nothing
            End If
        End If
    End Sub
#End Region


End Module
End Namespace

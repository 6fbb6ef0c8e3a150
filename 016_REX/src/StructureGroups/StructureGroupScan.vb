' Keeps one shared Revit ElementSet that must be created with CreateElementSet before use and
' released with DisposeElementSet afterwards. Execute walks Robot's group objects in numeric order
' and reads each one's name, subname and type description. ProcessGroups deletes the temporary
' group registered under ModuleCode.
Imports Autodesk.Revit.DB
Imports RevitRobotExchange
Imports RevitSections
Imports RobotUtilities

Namespace StructureGroups
Partial Module StructureGroupScan
    ''' <summary>
    ''' Passed to RobotModelUtils.DeleteTempGroup to pick out this module's temporary group.
    ''' </summary>
    Public Const ModuleCode As String = "RSTBS"
    Public SharedElementSet As ElementSet

    Public Sub CreateElementSet()
        SharedElementSet = SectionLoader.RevitApplication.Create.NewElementSet()
    End Sub

    ''' <summary>
    ''' Must follow CreateElementSet, since calling Dispose on Nothing throws; the field is then
    ''' cleared.
    ''' </summary>
    Public Sub DisposeElementSet()
        SharedElementSet.Dispose()
        SharedElementSet = Nothing
    End Sub

    Public Sub Execute()
        RSTBS_ConfigureGroups()
    End Sub

    Public Sub ProcessGroups()
        RSTBS_DeleteGroup()
    End Sub
#Region "Implementation"

#Region "RobotAPI"
    Private Sub RSTBS_ConfigureGroups()
        'The name of the group
        Dim MyName As String
        Dim subname As String
        Dim mytypedescription As String

        MyName = ""
        subname = ""
        mytypedescription = ""

        Dim GroupObjectNumber As Integer
        Dim TempNumber As Integer

        GroupObjectNumber = ExchangeBridge.RobotStructure.GroupObjects.FindFirst()
        ' A first number of zero or less means there are no group objects and the loop does not
        ' run.
        While GroupObjectNumber > 0

            'fill the variables
            ExchangeBridge.RobotStructure.GroupObjects.GetContents(GroupObjectNumber, MyName, subname, mytypedescription)

            TempNumber = ExchangeBridge.RobotStructure.GroupObjects.FindNext(GroupObjectNumber)

            ' Stops when FindNext does not advance, for example 3 then 7 then 7, so the walk
            ' cannot loop forever.
            If TempNumber <= GroupObjectNumber Then Exit While

            GroupObjectNumber = TempNumber

        End While

    End Sub

    Private Sub RSTBS_DeleteGroup()
        RobotModelUtils.DeleteTempGroup(ModuleCode, True)
    End Sub

#End Region


#End Region
End Module
End Namespace

Imports REX.DRevit2Robot
Imports System.Linq
Imports RobotOM
Imports Xunit

' 016: the section names that the exchange compares between the hosts are matched without spaces; the
' section-database window deletes or moves the active section database that the user selects.
Public Class SectionNameTests

    <Fact>
    Public Sub SectionNamesAreComparedWithoutSpaces()
        Dim utl As New clStringUtl()
        Assert.Equal("HEA200", utl.NoSpaces("HEA 200"))
        Assert.Equal(vbTab & "IPE", utl.NoSpaces(" " & vbTab & "I P E"))
        Assert.Equal("a b", utl.NoDoubleSpaces("a   b"))
        Assert.Equal("007", utl.FormatIndex(7, 3))
        Assert.Equal("1234", utl.FormatIndex(1234, 3))
    End Sub

    ''' <summary>The project's active section databases as the program keeps them: one that it lacks has its name but no database.</summary>
    Private Class ActiveDatabases
        Inherits RobotSectionDatabaseListClass
        Implements IRobotSectionDatabaseList

        Public Shadows Function GetDatabase(ByVal index As Integer) As RobotSectionDatabase Implements IRobotSectionDatabaseList.GetDatabase
            Return If(New RobotProjectPreferencesClass().SectionsFound.Find([Get](index)) > 0, MyBase.GetDatabase(index), Nothing)
        End Function
    End Class

    Private Class PreferencesOfActive
        Inherits RobotProjectPreferencesClass
        Implements IRobotProjectPreferences

        Public ReadOnly Active As New ActiveDatabases()

        Public Shadows ReadOnly Property SectionsActive As RobotSectionDatabaseList Implements IRobotProjectPreferences.SectionsActive
            Get
                Return Active
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The section-database window over a project whose first active database is one the program lacks: the
    ''' user selects the second database's row and deletes it, and that database leaves the list.
    ''' </summary>
    <Fact>
    Public Sub DatabaseDeletedInTheWindowIsTheOneSelected()
        Dim robot As RobotApplicationClass = RobotHost.Start() ' the program, with its section databases installed
        Dim preferences As New PreferencesOfActive()
        Dim found As RobotSectionDatabaseList = preferences.SectionsFound
        preferences.Active.Add("GONE")
        preferences.Active.Add(found.Get(1))
        ' the exchange's link to the program and its preferences, as a run leaves them for the window
        Dim bridge As Type = GetType(AddSectionDatabase).Assembly.GetType("RevitRobotExchange.ExchangeBridge")
        Dim app As Reflection.FieldInfo = bridge.GetField("RobotApp"), prefs As Reflection.FieldInfo = bridge.GetField("ProjectPreferences")
        Dim before As Object() = {app.GetValue(Nothing), prefs.GetValue(Nothing)}
        app.SetValue(Nothing, robot)
        prefs.SetValue(Nothing, preferences)
        Try
            Using window As New AddSectionDatabase()
                window.Show()
                Dim grid As DataGridView = CType(window.Controls.Find("DataGridViewDBActive", True)(0), DataGridView)
                ' the database's row selected, as the window selects one (on this runtime a row set selected leaves the buttons off)
                Dim row As Integer = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("ColumnDBName").Value) = found.Get(1)).Index
                GetType(AddSectionDatabase).GetMethod("SetSelectedDBActive", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {row})
                CType(window.Controls.Find("cmdDel", True)(0), Button).PerformClick()
            End Using
        Finally
            app.SetValue(Nothing, before(0))
            prefs.SetValue(Nothing, before(1))
        End Try
        Assert.Equal(1, preferences.Active.Count)
        Assert.Equal("GONE", preferences.Active.Get(1))
    End Sub

End Class

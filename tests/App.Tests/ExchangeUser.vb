Imports System.Collections.Generic
Imports System.Linq

' The BIM host with the sample building loaded, and the user at the exchange's modal windows: the
' first window's choice (send or update, live or a file) is made as a user makes it, a file window
' gets the file's name typed in, and each window is closed with its OK (or Save/Open) button.
Public Module ExchangeUser

    ''' <summary>The sample building of the start console (stubs/Host/samples/exchange.model), its BIM host's lines.</summary>
    Public Function LoadBuilding() As Autodesk.Revit.UI.UIApplication
        Dim folder As String = IO.Path.GetDirectoryName(GetType(ExchangeUser).Assembly.Location)
        Dim path As String = IO.Path.GetFullPath(IO.Path.Combine(folder, "../../../../stubs/Host/samples/exchange.model"))
        Dim model As Host.ModelFile = Host.ModelFile.Read(path)
        model.Lines.RemoveAll(Function(l) l.Kind.StartsWith("robot.")) ' the user's edit in the analysis program: the tests make their own
        Return Host.BimHost.Load(model)
    End Function

    ''' <summary>
    ''' Runs the exchange's start on the host's selection. update/toFile make the first window's
    ''' choice; fileName is typed into a file window. Returns the start's result; answered gets the
    ''' type names of the windows answered, each followed by the rows of its tables ("row " and the cells).
    ''' theoreticalReinforcement ticks the update's option of reading the program's reinforcement areas.
    ''' </summary>
    Public Function Run(ByVal ui As Autodesk.Revit.UI.UIApplication, ByVal update As Boolean, ByVal toFile As Boolean, ByVal fileName As String, ByVal answered As List(Of String), Optional ByVal theoreticalReinforcement As Boolean = False) As Autodesk.Revit.UI.Result
        Dim seen As New HashSet(Of Form)
        Dim failed As Exception = Nothing
        Dim message As String = ""
        Dim result As Autodesk.Revit.UI.Result
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       Dim form As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not seen.Contains(f))
                                       If form Is Nothing Then Return
                                       Dim ok As Button = OkButton(form)
                                       If ok Is Nothing Then Return
                                       seen.Add(form)
                                       answered.Add(form.GetType().Name)
                                       For Each grid As DataGridView In AllControls(form).OfType(Of DataGridView)()
                                           For Each row As DataGridViewRow In grid.Rows
                                               answered.Add("row " & String.Join(" ", row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))))
                                           Next
                                       Next
                                       Try
                                           Fill(form, update, toFile, fileName, theoreticalReinforcement)
                                       Catch e As Exception
                                           failed = e
                                       End Try
                                       ' pressed once this tick is over: a window it opens gets its own turn
                                       form.BeginInvoke(New MethodInvoker(AddressOf ok.PerformClick))
                                   End Sub
            timer.Start()
            Dim command As New REX.DRevit2Robot.RevitToRobotCmd()
            result = command.Execute(New Autodesk.Revit.UI.ExternalCommandData(ui), message, ui.ActiveUIDocument.Selection.Elements)
        End Using
        If failed IsNot Nothing Then Throw New InvalidOperationException("filling in " & answered.Last() & " failed", failed)
        Return result
    End Function

    Private Sub Fill(ByVal form As Form, ByVal update As Boolean, ByVal toFile As Boolean, ByVal fileName As String, ByVal theoreticalReinforcement As Boolean)
        If TypeOf form Is REX.DRevit2Robot.RawRevitToRobotCmds Then
            CType(form.Controls.Find(If(update, "RadioButtonUpdate", "RadioButtonSend"), True)(0), RadioButton).Checked = True
            CType(form.Controls.Find("CheckBoxUseFile", True)(0), CheckBox).Checked = toFile
        ElseIf theoreticalReinforcement AndAlso TypeOf form Is REX.DRevit2Robot.UpdateOptions Then
            CType(form.Controls.Find("CheckBoxTheoreticalReinforcement", True)(0), CheckBox).Checked = True
        ElseIf fileName IsNot Nothing Then
            ' a file window: its name box is the one that takes a file name
            Dim box As Control = AllControls(form).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
            If box IsNot Nothing Then box.Text = fileName
        End If
    End Sub

    Private Function OkButton(ByVal form As Form) As Button
        Dim buttons As List(Of Button) = AllControls(form).OfType(Of Button)().Where(Function(b) b.Visible AndAlso b.Enabled).ToList()
        Dim found As Button = buttons.FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b.DialogResult = DialogResult.Yes)
        If found Is Nothing Then found = TryCast(form.AcceptButton, Button)
        Return found
    End Function

    Private Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each inner As Control In AllControls(child)
                Yield inner
            Next
        Next
    End Function

End Module

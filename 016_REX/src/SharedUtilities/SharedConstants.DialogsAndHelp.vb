Namespace SharedUtilities

''' <summary>
''' What the dialogs share: placing a dialog over the host window, help and about. The dialog
''' number tells which dialog asks: 0 the command chooser, 1 the send options, 2 the update.
''' </summary>
Partial Module SharedConstants

    ''' <summary>
    ''' The help file beside this assembly, named after the tool.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String
        Get
            Return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(SharedConstants).Assembly.Location), ToolIdentifier & ".chm")
        End Get
    End Property

    Public ReadOnly Property ToolVersion() As String
        Get
            Return GetType(SharedConstants).Assembly.GetName().Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Centres the dialog on the host window when its rectangle is known, else on the screen.
    ''' </summary>
    Public Sub CenterDialog(ByVal dialog As System.Windows.Forms.Form)
        Dim hostHandle As IntPtr = IntPtr.Zero
        If RevitSections.SectionLoader.RevitWindow IsNot Nothing Then hostHandle = RevitSections.SectionLoader.RevitWindow.Handle
        If hostHandle <> IntPtr.Zero Then
            Dim hostRect As InputHooks.NativeMethods.Rect
            Try
                If InputHooks.NativeMethods.GetWindowRect(hostHandle.ToInt32(), hostRect) <> 0 Then
                    dialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                    dialog.Left = (hostRect.Left + hostRect.Right - dialog.Width) \ 2
                    dialog.Top = (hostRect.Top + hostRect.Bottom - dialog.Height) \ 2
                    Return
                End If
            Catch ex As System.Exception
                ' No window rectangle on this system: the screen centre below.
            End Try
        End If
        dialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Dim area As System.Drawing.Rectangle = System.Windows.Forms.Screen.FromControl(dialog).WorkingArea
        dialog.Left = area.Left + (area.Width - dialog.Width) \ 2
        dialog.Top = area.Top + (area.Height - dialog.Height) \ 2
    End Sub

    Public Sub MySetStartLocation(ByVal dialog As System.Windows.Forms.Form)
        CenterDialog(dialog)
    End Sub

    ''' <summary>
    ''' Opens the help at the topic of the dialog; a message when the help file is not installed.
    ''' </summary>
    Public Sub ShowHelp(ByVal dialogNumber As Integer)
        If System.IO.File.Exists(HelpFile) Then
            System.Windows.Forms.Help.ShowHelp(Nothing, HelpFile, System.Windows.Forms.HelpNavigator.TopicId, CStr(dialogNumber))
        Else
            System.Windows.Forms.MessageBox.Show(HelpFile, ToolIdentifier, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub

    Public Sub ShowHelpPage(ByVal dialogNumber As Integer)
        ShowHelp(dialogNumber)
    End Sub

    Public Sub ShowRTRHelp(ByVal dialogNumber As Integer)
        ShowHelp(dialogNumber)
    End Sub

    ''' <summary>
    ''' F1 on the dialog opens its help topic.
    ''' </summary>
    Public Sub SetHelpContextID(ByVal dialog As System.Windows.Forms.Form)
        Dim dialogNumber As Integer = 0
        If TypeOf dialog Is REX.DRevit2Robot.SendOptions Then dialogNumber = 1
        If TypeOf dialog Is REX.DRevit2Robot.UpdateOptions Then dialogNumber = 2
        AddHandler dialog.HelpRequested, Sub(sender As Object, e As System.Windows.Forms.HelpEventArgs)
                                             ShowHelp(dialogNumber)
                                             e.Handled = True
                                         End Sub
    End Sub

    ''' <summary>
    ''' The tool's name and version.
    ''' </summary>
    Public Sub ShowAbout(ByVal dialogNumber As Integer)
        System.Windows.Forms.MessageBox.Show(ToolIdentifier & " " & ToolVersion, ToolIdentifier, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
    End Sub

    Public Sub ShowAboutPage(ByVal dialogNumber As Integer)
        ShowAbout(dialogNumber)
    End Sub

    ''' <summary>
    ''' Writes the version after the text of the dialog's About link.
    ''' </summary>
    Public Sub AddRTRVersion2LinkLabel(ByVal dialog As System.Windows.Forms.Form)
        Dim found() As System.Windows.Forms.Control = dialog.Controls.Find("LinkLabelAbout", True)
        If found.Length > 0 Then
            found(0).Text = found(0).Text & " " & ToolVersion
        End If
    End Sub

End Module

End Namespace

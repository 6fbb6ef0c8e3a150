' Entry point the REX host drives to run the Revit-to-Robot exchange. One of the Create or Modal
' overloads stores a REXContext in m_AppContext and sets m_IsAppContext. Show then branches on the
' host product type. Outside Revit it only shows a localized warning. Inside Revit it runs
' RevitToRobotCmd on the command data and elements held in the context, reports any error message
' and writes the outcome into Extension.Result. Option Compare Text makes the string = and <>
' tests here case-insensitive.
Option Compare Text

Imports REX.DRevit2Robot.REX.Common.Dict
Imports REX.DRevit2Robot.REX.Common.Engine
Imports REX.DRevit2Robot.REX.Common

Imports Autodesk.REX.Common

Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot
Public Class Application
    Implements IREXApplication2

    Public m_AppContext As REXContext
    Public m_IsAppContext As Boolean = False

#Region "Standard functions of application class"

    ''' <summary>
    ''' Returns True only when CommandObject is "UserInterface", in any letter case; any other
    ''' command yields Nothing.
    ''' </summary>
    Private Function Command(ByRef CommandStruct As REXCommand) As Object Implements IREXApplication.Command
        Dim ReturnObject As Object = Nothing
        If CommandStruct.CommandObject = "UserInterface" Then
            ReturnObject = True
        End If
        Return ReturnObject
    End Function

    Private Function Control() As System.Windows.Forms.UserControl Implements IREXApplication.Control
        Dim ReturnControl As System.Windows.Forms.UserControl = Nothing
        Return ReturnControl
    End Function


    Public Sub Close() Implements IREXApplication.Close
    End Sub

    ''' <summary>
    ''' Progress state is initialized before the validity check. If that check fails, Create returns
    ''' False without storing the context, so a later Show returns False.
    ''' </summary>
    Public Function Create(ByRef AppContext As REXContext) As Boolean Implements IREXApplication2.Create
        ProgressState.ProgressContext.Initialize(AppContext)

        Dim rconst As New REX.Common.Engine.Support.REXConst
        If rconst.CheckValidity() = False Then
            Return False
        End If

        ' Inside Revit the regional setting follows the host control's culture name; for any other
        ' product it comes from a REXEnvironment built with the argument shown.
        If AppContext.Product.Type = REXInterfaceType.Revit Then
            'update culture
            Resources.ResourceProvider.Cultures.ChangeRegionalSetting(AppContext.Control.CultureInfoName)
        Else
            Dim myenv As New REXEnvironment("2011")
            Resources.ResourceProvider.Cultures.ChangeRegionalSetting(myenv.GetCultureInfo())
        End If

        m_IsAppContext = True
        m_AppContext = AppContext
        Return True
    End Function

    ''' <summary>
    ''' Unlike Create, this stores the context without the validity check and returns whatever Show
    ''' returns.
    ''' </summary>
    Public Function Modal(ByRef AppContext As REXContext) As Boolean Implements IREXApplication2.Modal
        m_IsAppContext = True
        m_AppContext = AppContext
        Return Show()
    End Function

    Public Function Create(ByRef AppContext As REXApplicationContext) As Boolean Implements IREXApplication.Create
        Dim NewAppContext As New REXContext(AppContext)
        ProgressState.ProgressContext.Initialize(NewAppContext)

        m_IsAppContext = True
        m_AppContext = NewAppContext
        Return True
    End Function

    Public Function Modal(ByRef AppContext As REXApplicationContext) As Boolean Implements IREXApplication.Modal
        Dim NewAppContext As New REXContext(AppContext)
        ProgressState.ProgressContext.Initialize(NewAppContext)

        m_IsAppContext = True
        m_AppContext = NewAppContext
        Return Show()
    End Function

    Public Function [Event](ByRef EventStruct As REXEvent) As Object Implements IREXApplication.Event
        Dim ReturnObject As Object = Nothing
        Return ReturnObject
    End Function

    ''' <summary>
    ''' Returns True once either branch has run, whatever the command outcome; that outcome is
    ''' reported through Extension.Result instead.
    ''' </summary>
    Public Function Show() As Boolean Implements IREXApplication.Show
        Dim ReturnValue As Boolean = False
        If m_IsAppContext = True Then
            If m_AppContext.Product.Type <> REXInterfaceType.Revit Then
                ShowInNonRevitContext()
            Else
                ShowInRevitContext()
            End If
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

#End Region


    Public Sub ShowInNonRevitContext()
        Dim msg As String = String.Format(Localization.LocalizedStrings.ExtOnlyOnRevit(), m_AppContext.Product.VersionName)
        MsgBox(msg, MsgBoxStyle.Exclamation, Localization.LocalizedStrings.Title())
    End Sub

    Public Sub ShowInRevitContext()

        Dim o_rtr As New RevitToRobotCmd
        Dim elementSetTypeKey = "REX_RunContext"
        Dim revitElements As ElementSet
        Dim refs As ExternalCommandData
        Dim cmdResult As Result
        Dim errorMessage As String
        Dim val As Object

        ' If either object is absent from Product.Objects, refs or revitElements stays Nothing and
        ' is passed to Execute as is.
        If m_AppContext.Product.Objects.TryGetValue("ExternalCommandData", val) Then
            refs = CType(val, ExternalCommandData)
        End If

        If m_AppContext.Product.Objects.TryGetValue("Elements", val) Then
            revitElements = CType(val, ElementSet)
        End If


        ' When the extension has a REX_RunContext reference, that entry goes to Execute in place
        ' of errorMessage.
        If m_AppContext.Extension.References.ContainsKey(elementSetTypeKey) = True Then
            cmdResult = o_rtr.Execute(refs, m_AppContext.Extension.References(elementSetTypeKey), revitElements)
        Else
            cmdResult = o_rtr.Execute(refs, errorMessage, revitElements)
        End If

        ' VB string comparison treats Nothing as equal to "", so the error box appears only when
        ' errorMessage holds text.
        If errorMessage <> "" Then
            MessageBox.Show(RevitSections.SectionLoader.RevitWindow, errorMessage, Localization.LocalizedStrings.Title(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' Cancelled and Failed map to their REX counterparts; any other Result counts as
        ' Succeeded.
        If cmdResult = Result.Cancelled Then
            m_AppContext.Extension.Result = REXResultType.Cancelled
        ElseIf cmdResult = Result.Failed Then
            m_AppContext.Extension.Result = REXResultType.Failed
        Else
            m_AppContext.Extension.Result = REXResultType.Succeeded
        End If
    End Sub
End Class
End Namespace

' Provides two shared caches, Cultures and Resources, that hold the last loaded culture manager
' and resource manager. Each cache reloads only when the requested language id, language name or
' domain differs from the last request. When loading fails, language 1 or "en-US" is used instead.
' The culture properties build CultureInfo objects lazily from the system default LCID and fall
' back to the current thread's culture. Option Compare Text makes the language name and domain
' comparisons case-insensitive.
Option Compare Text

Namespace Resources
Module ResourceProvider

    Public Cultures As New CultureManagers()
    Public Resources As New ResourceManagers()

    ''' <summary>
    ''' Imports the Windows GetSystemDefaultLCID call, whose integer LCID feeds the CultureInfo
    ''' constructors below.
    ''' </summary>
    Public Declare Function GetSystemDefaultLcid Lib "kernel32.dll" Alias "GetSystemDefaultLCID" () As Integer

#Region "LOCALIZATIONS"
    Public Class CultureManagers
        Private _clRobot As Autodesk.Common.AResourcesControl.CultureManager
        ''' <summary>
        ''' -1 means no language id is cached yet; a by-name load sets it back to -1.
        ''' </summary>
        Private _actLanguageID As Long = -1
        Private _actLanguageName As String = ""
        Private _uiCulture As System.Globalization.CultureInfo
        Private _ciCulture As System.Globalization.CultureInfo

        'Default culture manager return func
        Public Function GetCultureManager() As Autodesk.Common.AResourcesControl.CultureManager
            Return _clRobot
        End Function

        'Culture manager return func ( by Language ID )
        Public Function GetCultureManagerById(ByVal poLangID As Long) As Autodesk.Common.AResourcesControl.CultureManager
            ' By id and by name share _clRobot but track separate last values. A by-name load
            ' clears the last id, so the next by-id call loads again.
            If (poLangID <> _actLanguageID) Then
                _actLanguageID = poLangID
                Return LoadCultureManager(poLangID)
            Else
                ' This branch builds a manager only when the id equals the cached one but none
                ' exists yet, for example a first call with -1. A failed load is replaced by a new
                ' manager for language 1.
                If (_clRobot Is Nothing) Then
                    _clRobot = New Autodesk.Common.AResourcesControl.CultureManager(System.Reflection.Assembly.GetExecutingAssembly, poLangID)
                    If (_clRobot.Loaded = False) Then
                        _clRobot = New Autodesk.Common.AResourcesControl.CultureManager(System.Reflection.Assembly.GetExecutingAssembly, 1L)
                    End If
                End If
                Return _clRobot
            End If
        End Function

        'Culture manager by language ID
        Public Function LoadCultureManager(ByVal poLangID As Long) As Autodesk.Common.AResourcesControl.CultureManager
            ' Always builds a new manager and never consults or updates _actLanguageID. On failure
            ' it switches the same object to language 1 and loads again.
            _clRobot = New Autodesk.Common.AResourcesControl.CultureManager(System.Reflection.Assembly.GetExecutingAssembly, poLangID)
            If (_clRobot.Loaded() = False) Then
                _clRobot.Language = 1
                _clRobot.Load()
            End If
            Return _clRobot
        End Function

        'Culture manager return function ( by language name )
        Public Function GetCultureManagerByName(ByVal poLangName As String) As Autodesk.Common.AResourcesControl.CultureManager
            ' Because the comparison ignores case, "EN-us" after "en-US" returns the cached
            ' manager. A by-id load does not clear _actLanguageName, so repeating the last name
            ' returns whatever _clRobot holds at that moment.
            If (poLangName <> _actLanguageName) Then
                _actLanguageName = poLangName
                Return LoadCultureManagerByName(poLangName)
            Else
                If (_clRobot Is Nothing) Then
                    _clRobot = New Autodesk.Common.AResourcesControl.CultureManager(System.Reflection.Assembly.GetExecutingAssembly, poLangName)
                    If (_clRobot.Loaded = False) Then
                        _clRobot = New Autodesk.Common.AResourcesControl.CultureManager(System.Reflection.Assembly.GetExecutingAssembly, "en-US")
                    End If
                End If
                Return _clRobot
            End If
        End Function

        'Culture manager by language name
        Public Function LoadCultureManagerByName(ByVal poLangName As String) As Autodesk.Common.AResourcesControl.CultureManager
            _actLanguageID = -1
            _clRobot = New Autodesk.Common.AResourcesControl.CultureManager(System.Reflection.Assembly.GetExecutingAssembly, poLangName)
            If (_clRobot.Loaded() = False) Then
                _clRobot.CultureInfoName = "en-US"
                _clRobot.Load()
            End If
            Return _clRobot
        End Function

        Public ReadOnly Property GetCulture() As System.Globalization.CultureInfo
            Get
                ' Built once and then kept; if the system LCID is not a valid culture, the
                ' constructor throws and the thread culture is used instead.
                If _ciCulture Is Nothing Then
                    Try
                        _ciCulture = New System.Globalization.CultureInfo(ResourceProvider.GetSystemDefaultLcid())
                    Catch ex As Exception
                        _ciCulture = System.Threading.Thread.CurrentThread.CurrentCulture
                    End Try
                End If
                Return _ciCulture
            End Get
        End Property

        Public ReadOnly Property GetUICulture() As System.Globalization.CultureInfo
            Get
                ' Cached separately from GetCulture, and falls back to the thread's UI culture.
                If _uiCulture Is Nothing Then
                    Try
                        _uiCulture = New System.Globalization.CultureInfo(ResourceProvider.GetSystemDefaultLcid())
                    Catch ex As Exception
                        _uiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture
                    End Try
                End If
                Return _uiCulture
            End Get
        End Property
    End Class

    Public Class ResourceManagers
        Private _clRes As Autodesk.Common.AResourcesControl.Manager
        ''' <summary>
        ''' These start as -1 and "", but the _clRes Is Nothing test forces the first build anyway.
        ''' </summary>
        Private _resLangID As Long = -1
        Private _resDomain As String = ""


        ''' <summary>
        ''' Always requests domain "res" in language 1. Alternating with
        ''' GetResourceManagerByLanguage(1036) therefore rebuilds the manager on every switch.
        ''' </summary>
        Public Function GetResourceManager() As Autodesk.Common.AResourcesControl.Manager
            Dim mng As Autodesk.Common.AResourcesControl.Manager = LoadResourceManager("res", 1)
            Return mng
        End Function

        Public Function GetResourceManagerByLanguage(ByVal poLangID As Long) As Autodesk.Common.AResourcesControl.Manager
            Return LoadResourceManager("res", poLangID)
        End Function

        ''' <summary>
        ''' Declared As Object, so the getters convert the result back to Manager. The manager is
        ''' rebuilt when there is none yet or when either argument changed.
        ''' </summary>
        Public Function LoadResourceManager(ByVal poResZnameDomain As String, ByVal poLangID As Long) As Object
            ' The manager is built again whenever the domain or language differs from the last
            ' call; otherwise the cached manager is returned.
            If (_clRes Is Nothing OrElse poLangID <> _resLangID OrElse poResZnameDomain <> _resDomain) Then
                _resLangID = poLangID
                _resDomain = poResZnameDomain
                _clRes = New Autodesk.Common.AResourcesControl.Manager(System.Reflection.Assembly.GetExecutingAssembly, poLangID, poResZnameDomain)
                ' On a failed load the same manager object switches to language 1 and loads again.
                If (_clRes.Loaded = False) Then
                    _clRes.Language = 1
                    _clRes.Load()
                End If
            End If
            Return _clRes
        End Function

    End Class

#End Region

End Module
End Namespace

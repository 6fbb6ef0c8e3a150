Option Compare Text

Namespace Resources
Partial Module ResourceProvider

    Partial Public Class CultureManagers

        ''' <summary>
        ''' Takes the host's culture (e.g. "de-DE") for the exchange's texts and number formats, and
        ''' loads the culture manager of that language. A name that names no culture keeps the
        ''' current ones.
        ''' </summary>
        Public Sub ChangeRegionalSetting(ByVal cultureName As String)
            If cultureName Is Nothing OrElse Trim(cultureName) = "" Then Return
            Dim culture As System.Globalization.CultureInfo
            Try
                culture = New System.Globalization.CultureInfo(cultureName)
            Catch ex As System.Globalization.CultureNotFoundException
                Return
            End Try
            _uiCulture = culture
            _ciCulture = culture
            Localization.LocalizedStrings.Culture = culture
            GetCultureManagerByName(cultureName)
        End Sub

    End Class

End Module
End Namespace

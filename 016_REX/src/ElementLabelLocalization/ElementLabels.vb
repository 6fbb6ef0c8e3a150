' Maps the application's current language code to a localized label for each kind of structural
' element, and uses English text when a code has no entry. Each label function calls
' GetCurrentLanguage itself, so the language is read from the preferences on every call and no
' state is kept between calls. A change of language therefore shows in the next label requested.
' MatchesWildcardPattern does not depend on the labels and compares two strings position by
' position.
Option Compare Text
Option Explicit On
Option Strict Off

Namespace ElementLabelLocalization
Module ElementLabels
	''' <summary>
	''' Returns whatever integer the preferences report for argument 2. Callers only compare it
	''' against fixed codes, so any value they don't list, including zero, gives English labels.
	''' </summary>
	Function GetCurrentLanguage() As Integer
		GetCurrentLanguage = RevitRobotExchange.ExchangeBridge.RobotApp.Preferences.GetLanguage(2)
	End Function
	Function GetColumnName() As String
        ' Codes not listed here fall to Case Else and get "Column". Some codes, such as 35 and 55,
        ' give the same text.
        Select Case GetCurrentLanguage()
            Case 33
                GetColumnName = "Poteau"
            Case 39
                GetColumnName = "Colonna"
            Case 48
                GetColumnName = "Słup"
            Case 49
                GetColumnName = "Stütze"
            Case 31
                GetColumnName = "Kolom"
            Case 34
                GetColumnName = "Columna"
            Case 35
                GetColumnName = "Pilar"
            Case 37
                GetColumnName = "Stup"
            Case 38
                GetColumnName = "Steber"
            Case 40
                GetColumnName = "Stâlp"
            Case 55
                GetColumnName = "Pilar"
            Case 72
                GetColumnName = "Post"
            Case 90
                GetColumnName = "Kolon"

            Case Else
                GetColumnName = "Column"

        End Select

    End Function
    Function GetBeamName() As String
        Select Case GetCurrentLanguage()
            Case 33
                GetBeamName = "Poutre"
            Case 39
                GetBeamName = "Trave"
            Case 48
                GetBeamName = "Belka"
            Case 49
                GetBeamName = "Balken"
            Case 31
                GetBeamName = "Ligger"
            Case 34
                GetBeamName = "Viga"
            Case 35
                GetBeamName = "Viga"
            Case 37
                GetBeamName = "Greda"
            Case 38
                GetBeamName = "Nosilec"
            Case 40
                GetBeamName = "Grindă"
            Case 55
                GetBeamName = "Viga"
            Case 72
                GetBeamName = "Tala"
            Case 90
                GetBeamName = "Kiriţ"

            Case Else
                GetBeamName = "Beam"

        End Select

    End Function
    Function GetBraceName() As String
        ' This Select has no language-specific cases, so every code returns "Brace", although the
        ' language is still queried.
        Select Case GetCurrentLanguage()

            Case Else
                GetBraceName = "Brace"

        End Select

    End Function
    Function GetSimpleBarName() As String
        Select Case GetCurrentLanguage()
            Case 33
                GetSimpleBarName = "Barre"
            Case 39
                GetSimpleBarName = "Barra"
            Case 48
                GetSimpleBarName = "Pr?t"
            Case 49
                GetSimpleBarName = "Stab"
            Case 31
                GetSimpleBarName = "Enkele staaf"
            Case 34
                GetSimpleBarName = "Barra"
            Case 35
                GetSimpleBarName = "Barra"
            Case 37
                GetSimpleBarName = "Jednostavni štap"
            Case 38
                GetSimpleBarName = "Palica"
            Case 40
                GetSimpleBarName = "Bar? simpl?"
            Case 55
                GetSimpleBarName = "Barra"
            Case 72
                GetSimpleBarName = "Lihtne varras"
            Case 90
                GetSimpleBarName = "Basit çubuk"


            Case Else
                GetSimpleBarName = "Simple Bar"

        End Select

    End Function

    ''' <summary>
    ''' This covers fewer codes than the plain beam and column labels. Codes 37, 38, 55, 72 and 90
    ''' get "RC beam" in English here, while they still get localized plain labels.
    ''' </summary>
    Function GetRcBeamName() As String
        Select Case GetCurrentLanguage()
            Case 33
                GetRcBeamName = "Poutre BA"
            Case 39
                GetRcBeamName = "Trave in CA"
            Case 48
                GetRcBeamName = "Belka ?elbetowa"
            Case 49
                GetRcBeamName = "Stahlbetonträger"
            Case 31
                GetRcBeamName = "Betonnen ligger"
            Case 34
                GetRcBeamName = "Viga de hormigón armado"
            Case 35
                GetRcBeamName = "Viga (h.arm.)"
            Case 40
                GetRcBeamName = "Grinda BA"

            Case Else
                GetRcBeamName = "RC beam"

        End Select

    End Function
    ''' <summary>
    ''' This uses the same set of codes as GetRcBeamName, so a pair of RC labels always comes out in
    ''' one language.
    ''' </summary>
    Function GetRcColumnName() As String
        Select Case GetCurrentLanguage()
            Case 33
                GetRcColumnName = "Poteau BA"
            Case 39
                GetRcColumnName = "Colonna in CA"
            Case 48
                GetRcColumnName = "S?up ?elbetowy"
            Case 49
                GetRcColumnName = "Stahlbetonstütze"
            Case 31
                GetRcColumnName = "Betonnen kolom"
            Case 34
                GetRcColumnName = "Columna de hormigón armado"
            Case 35
                GetRcColumnName = "Columna (h.arm.)"
            Case 40
                GetRcColumnName = "Stâlp BA"

            Case Else
                GetRcColumnName = "RC column"

        End Select

    End Function

    ''' <summary>
    ''' Returns True only when both strings have the same length and each position either matches or
    ''' holds "?" in either string, so "?" acts as a one-character wildcard on both sides. For
    ''' example, "B?am" against "beam" gives True, and "Beam" against "Beams" gives False at the
    ''' length check.
    ''' </summary>
    Function MatchesWildcardPattern(ByVal value As String, ByVal pattern As String)
        ' * CHECK IF THE STRINGS CONTAIN SAME CHARACTERS. HERE THE CHARACTERS IN EACH STRING ARE TESTED PERSONALLY
        ' * THE "?" CHARACTER IS NOT IMPLIED IN THE COMPARISON.
        ' *************************************************************************************************************

        MatchesWildcardPattern = False
        ' NOT EQUAL = LENGTH OF STRING DIFFERS
        If value.Length <> pattern.Length Then Exit Function
        Dim valueChar As String, index As Integer, patternChar As String
        For index = 0 To value.Length - 1
            valueChar = value.Substring(index, 1)
            patternChar = pattern.Substring(index, 1)
            ' NOT EQUAL IF DIFFERENT LETTERS
            If valueChar <> "?" And patternChar <> "?" Then
                ' Under Option Compare Text this comparison ignores case, so "A" and "a" count as
                ' equal.
                If valueChar <> patternChar Then Exit Function
            End If
        Next
        ' This is reached only when no position failed to match. Two empty strings pass the length
        ' check, skip the loop and return True.
        MatchesWildcardPattern = True

    End Function


End Module
End Namespace

' Converts between Robot labels on panels, bars and nodes and a text form made of NAME=value pairs
' separated by semicolons. The Read subs clear the text and let the Append subs add one pair for
' each label that is present, through AppendLabelPair. The Apply subs take pairs off a copy of the
' text with SplitNextLabel and pass each complete pair to a per-type setter keyed on the
' upper-cased name. GetLabelValue uses the same splitter to look up a single name.
Option Compare Text
Imports LabelGrouping
Imports System
Imports REX
Imports RobotOM

Namespace LabelServices
Partial Module LabelStringCodec

#Region " labels get value "

    ''' <summary>
    ''' Returns the value of the first pair whose name equals LabelIdent, ignoring case and
    ''' surrounding spaces, or an empty string when none matches; Txt itself is left unchanged
    ''' because the splitter works on the copy a.
    ''' </summary>
    Public Function GetLabelValue(Txt As String, LabelIdent As String) As String
        Dim a As String, b As String, c As String
        Dim string1 As String
        string1 = ""
        a = Txt
        Do
            SplitNextLabel(a, b, c)
            If Trim(UCase(b)) = UCase(LabelIdent) Then
                string1 = c
                Exit Do
            End If
            ' This test comes after the comparison, so the last pair is still examined before the
            ' loop ends.
            If a = "" Then Exit Do
        Loop

        Return string1

    End Function


#End Region

#Region " labels set value "

    Public Sub ApplyObjectLabels(robotObject As RobotOM.RobotObjObject, txt As String)
        Dim nazev As String, hodnota As String, a As String
        Dim pusti As Boolean
        a = txt

        ' pusti records whether any label was set, so Update is called only when something
        ' changed.
        pusti = False
        Do
            SplitNextLabel(a, nazev, hodnota)
            ' Pairs with an empty name or value are skipped, but the loop still goes on to the
            ' remaining text.
            If (hodnota <> "") And (nazev <> "") Then
                ApplyObjectLabel(nazev, hodnota, robotObject)
                pusti = True
            End If

            If a = "" Then Exit Do
        Loop

        If pusti Then
            robotObject.Update()
        End If
    End Sub

    Public Sub ReadObjectLabels(robotObject As RobotOM.RobotObjObject, ByRef txt As String)
        txt = ""
        AppendObjectLabels(txt, robotObject)
    End Sub

    Public Sub ApplyBarLabels(robotBar As RobotOM.RobotBar, txt As String)
        Dim nazev As String, hodnota As String, a As String

        a = txt

        Do
            SplitNextLabel(a, nazev, hodnota)
            If (hodnota <> "") And (nazev <> "") Then
                LabelBarSetAttributes(nazev, hodnota, robotBar)
            End If

            If a = "" Then Exit Do
        Loop
    End Sub

    Public Sub ReadBarLabels(robotBar As RobotOM.RobotBar, ByRef txt As String)
        txt = ""
        AppendBarLabels(txt, robotBar)
    End Sub
    Public Sub ApplyNodeLabels(robotNode As RobotOM.RobotNode, txt As String)
        Dim nazev As String, hodnota As String, a As String

        a = txt

        Do
            SplitNextLabel(a, nazev, hodnota)
            If (hodnota <> "") And (nazev <> "") Then
                ApplyNodeLabel(nazev, hodnota, robotNode)
            End If

            If a = "" Then Exit Do
        Loop
    End Sub

    Public Sub ReadNodeLabels(robotNode As RobotOM.RobotNode, ByRef txt As String)
        txt = ""
        AppendNodeLabels(txt, robotNode)
    End Sub

    ''' <summary>
    ''' Only the names CLADDING, REINFORCEMENT and CALC_MODEL are recognised, in any case; other
    ''' names are ignored. The labels go to the object's first part.
    ''' </summary>
    Public Sub ApplyObjectLabel(nazev As String, hodnota As String, robotObject As RobotOM.RobotObjObject)
        Select Case UCase(nazev)
            Case "CLADDING" : robotObject.GetPart(1).Attribs.SetLabel(IRobotLabelType.I_LT_CLADDING, hodnota)
            Case "REINFORCEMENT" : robotObject.GetPart(1).Attribs.SetLabel(IRobotLabelType.I_LT_PANEL_REINFORCEMENT, hodnota)
            Case "CALC_MODEL" : robotObject.GetPart(1).Attribs.SetLabel(IRobotLabelType.I_LT_PANEL_CALC_MODEL, hodnota)
        End Select
    End Sub
    ''' <summary>
    ''' Appends in a fixed order of cladding, reinforcement and calculation model, each only when
    ''' part 1 carries that label.
    ''' </summary>
    Public Sub AppendObjectLabels(ByRef txt As String, robotObject As RobotOM.RobotObjObject)
        Dim str As String

        If robotObject.GetPart(1).Attribs.HasLabel(IRobotLabelType.I_LT_CLADDING) Then
            str = robotObject.GetPart(1).Attribs.GetLabelName(IRobotLabelType.I_LT_CLADDING)
            AppendLabelPair(txt, "CLADDING", str)

        End If
        If robotObject.GetPart(1).Attribs.HasLabel(IRobotLabelType.I_LT_PANEL_REINFORCEMENT) Then
            str = robotObject.GetPart(1).Attribs.GetLabelName(IRobotLabelType.I_LT_PANEL_REINFORCEMENT)
            AppendLabelPair(txt, "REINFORCEMENT", str)

        End If

        If robotObject.GetPart(1).Attribs.HasLabel(IRobotLabelType.I_LT_PANEL_CALC_MODEL) Then
            str = robotObject.GetPart(1).Attribs.GetLabelName(IRobotLabelType.I_LT_PANEL_CALC_MODEL)
            AppendLabelPair(txt, "CALC_MODEL", str)

        End If
    End Sub

    ''' <summary>
    ''' Most label types are read from the bar itself, while bracket labels are read from its start
    ''' and end and written as BRACKET1 and BRACKET2.
    ''' </summary>
    Public Sub AppendBarLabels(ByRef txt As String, robotBar As RobotOM.RobotBar)
        Dim str As String

        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_CABLE) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_CABLE)
            AppendLabelPair(txt, "CABLE", str)

        End If
        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_ELASTIC_GROUND) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_ELASTIC_GROUND)
            AppendLabelPair(txt, "ELASTIC_GROUND", str)

        End If
        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_ELASTIC_GROUND) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_ELASTIC_GROUND)
            AppendLabelPair(txt, "ELASTIC_GROUND", str)

        End If

        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_GEO_IMPERFECTIONS) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_GEO_IMPERFECTIONS)
            AppendLabelPair(txt, "GEO_IMPERFECTIONS", str)

        End If

        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_NONLINEAR_HINGE) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_NONLINEAR_HINGE)
            AppendLabelPair(txt, "NONLINEAR_HINGE", str)

        End If

        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_OFFSET) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_OFFSET)
            AppendLabelPair(txt, "OFFSET", str)

        End If

        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_RELEASE) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_BAR_RELEASE)
            AppendLabelPair(txt, "RELEASE", str)

        End If

        If robotBar.HasLabel(IRobotLabelType.I_LT_MEMBER_TYPE) Then
            str = robotBar.GetLabelName(IRobotLabelType.I_LT_MEMBER_TYPE)
            AppendLabelPair(txt, "MEMBER_TYPE", str)

        End If

        If robotBar.Start.HasLabel(IRobotLabelType.I_LT_BAR_END_BRACKET) Then
            str = robotBar.Start.GetLabelName(IRobotLabelType.I_LT_BAR_END_BRACKET)
            AppendLabelPair(txt, "BRACKET1", str)

        End If

        If robotBar.End.HasLabel(IRobotLabelType.I_LT_BAR_END_BRACKET) Then
            str = robotBar.End.GetLabelName(IRobotLabelType.I_LT_BAR_END_BRACKET)
            AppendLabelPair(txt, "BRACKET2", str)

        End If


        ' Boolean properties are written as ".T." and only when true, so a false flag leaves no
        ' pair.
        If robotBar.InactiveBar Then
            str = ".T."
            AppendLabelPair(txt, "INACTIVE", str)

        End If

        If robotBar.ShearForces Then
            str = ".T."
            AppendLabelPair(txt, "SHEAR", str)

        End If

        ' Nothing is written for the default tension-compression setting; compression-only gives
        ' COMPRESSION, tension-only gives TENSION, and any other value gives STANDARD.
        If robotBar.TensionCompression <> IRobotBarTensionCompression.I_BTC_TENSION_COMPRESSION Then

            str = "STANDARD"
            If robotBar.TensionCompression = IRobotBarTensionCompression.I_BTC_COMPRESSION_ONLY Then str = "COMPRESSION"
            If robotBar.TensionCompression = IRobotBarTensionCompression.I_BTC_TENSION_ONLY Then str = "TENSION"
            AppendLabelPair(txt, "TENCOM", str)

        End If

        If robotBar.TrussBar Then
            str = ".T."
            AppendLabelPair(txt, "TRUSS", str)

        End If

    End Sub
    ''' <summary>
    ''' SUPPORT, in any case, is the only name applied to nodes.
    ''' </summary>
    Public Sub ApplyNodeLabel(nazev As String, hodnota As String, robotNode As RobotOM.RobotNode)
        Select Case UCase(nazev)
            Case "SUPPORT" : robotNode.SetLabel(IRobotLabelType.I_LT_SUPPORT, hodnota)
        End Select
    End Sub
    Public Sub AppendNodeLabels(ByRef txt As String, robotNode As RobotOM.RobotNode)
        Dim str As String

        If robotNode.HasLabel(IRobotLabelType.I_LT_SUPPORT) Then
            str = robotNode.GetLabelName(IRobotLabelType.I_LT_SUPPORT)
            AppendLabelPair(txt, "SUPPORT", str)

        End If

    End Sub
    ''' <summary>
    ''' Takes the next pair off the front of a, returning its name in b and its value in c and
    ''' leaving the rest in a. For example, a = "CABLE=C1;RELEASE=R2" has "=" at 6 and ";" at 9,
    ''' giving b = "CABLE", c = "C1" and a = "RELEASE=R2"; the next call gives b = "RELEASE", c =
    ''' "R2" and a = "".
    ''' </summary>
    Public Sub SplitNextLabel(ByRef a As String, ByRef b As String, ByRef c As String)
        'a <vstup><vystup>
        'b <vystup>
        'c <vystup>
        Dim i As Integer, i1 As Integer
        a = Trim(a)
        i = InStr(a, "=", CompareMethod.Text)
        b = ""
        c = ""

        ' When there is no "=" or the text starts with "=", a is cleared, so any pairs after that
        ' text are dropped and callers stop.
        If i > 1 Then
            b = Trim(Left(a, i - 1))
            i1 = InStr(i + 1, a, ";", CompareMethod.Text)
            ' A comma ends the value only when no semicolon follows the "="; in "A=1,B=2;C=3" the
            ' value of A is "1,B=2".
            If i1 = 0 Then i1 = InStr(i + 1, a, ",", CompareMethod.Text)
            If i1 > i Then
                c = Trim(Mid(a, i + 1, i1 - i - 1))
                a = Mid(a, i1 + 1)
            Else
                ' With no separator, the rest of the text becomes the value and the input is used
                ' up.
                c = Trim(Mid(a, i + 1))
                a = ""
            End If
        Else
            a = ""
        End If
    End Sub

    Public Sub AppendLabelPair(ByRef txt As String, nazev As String, hodnota As String)

        ' Blank values add nothing, and a semicolon is inserted only between pairs, so the text
        ' never starts with one.
        If Trim(hodnota) <> "" Then
            If txt <> "" Then txt = txt & ";"
            txt = txt & nazev & "=" & hodnota
        End If
    End Sub

#End Region

End Module
End Namespace

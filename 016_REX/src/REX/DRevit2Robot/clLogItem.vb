' Represents one log entry with severity flags and message text. FormattedMessage adds a head
' before the message, chosen in this order: error, then warning, then the Id head. IsJustInfo is
' True only when the error, warning and event flags are all clear. IsEvent starts as True, so a
' new item counts as info only after IsEvent is cleared.
Namespace REX.DRevit2Robot
Public Class clLogItem
    Public Id As Boolean
    Public IsError As Boolean = False
    Public IsWarning As Boolean = False
    Public IsEvent As Boolean = True
    Public Message As String

    ' Property IsJustInfo() As Boolean
    ' --------------------------------------------------------------------------------------
    Public ReadOnly Property IsJustInfo() As Boolean
        Get
            IsJustInfo = True
            If IsError Or IsWarning Or IsEvent Then
                IsJustInfo = False
            End If
        End Get
    End Property

    ' FormattedMessage()
    ' --------------------------------------------------------------------------------------
    Public Function FormattedMessage() As String

        ' Error...
        FormattedMessage = ""
        ' With IsError set and Id False, the message "x" formats as "Error:x", with no space after
        ' the colon.
        If IsError Then
            FormattedMessage += FormatLogItemHead("Error", ":")
            ' Warning
        ElseIf IsWarning Then
            FormattedMessage += FormatLogItemHead("Warning", ":")
        Else
            ' A plain item with Id False gets no head, so the result is the bare message text.
            If Id Then
                FormattedMessage += FormatLogItemHead("(#", "):")
            End If
        End If

        FormattedMessage += Message


    End Function

    ' FormatLogItemHead()
    ' --------------------------------------------------------------------------------------
    Private Function FormatLogItemHead(ByVal Prefix As String, ByVal Postfix As String) As String

        FormatLogItemHead = Prefix
        If Id Then
            FormatLogItemHead += " #" + Trim(Str(Id))
        End If

        FormatLogItemHead += Postfix

    End Function

    ' New 
    Public Sub New()
    End Sub

End Class
End Namespace
